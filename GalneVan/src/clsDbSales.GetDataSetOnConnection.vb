' Reads rows of the Sales table into a new clsDsSales DataSet, or returns one clsDrSales row, for
' callers that supply their own SqlConnection. Each method builds one SELECT over the same 26
' columns and differs only in its filter and sort: no filter, a fixed fldSaleID, or caller
' SqlParameters turned into WHERE conditions with "=" or LIKE, plus an optional ORDER BY. No state
' is shared between calls, because each call creates and disposes its own command and adapter.
' Every method runs inside a modPerformance.TraceObject, passes any exception to it, rethrows
' ThreadAbortException unchanged and wraps every other exception in an ApplicationException.
Imports System.Data.SqlClient
Imports System.Threading

Partial Public NotInheritable Class clsDbSales

#Region "Select Methods"
    ''' <summary>
    ''' Loads a DataSet of the records from the [Sales] table using the given sort.
    ''' </summary>
    ''' <param name="strOrderBy">Sort to use when returning data.</param>
    ''' <param name="scConnection">The SqlConnection to use.</param>
    ''' <returns>clsDsSales containing the data.</returns>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
                                          ByVal scConnection As SqlClient.SqlConnection) As clsDsSales
        ' strOrderBy is appended to the SQL as text, not as a parameter. It must therefore be a
        ' complete ORDER BY list such as "[fldSaleDateTime] DESC".
        Using TraceObject As New modPerformance.TraceObject

            Try
                ' The 26 column names are repeated word for word in every method of this class, so
                ' adding or renaming a column means changing each copy; Fill maps result columns
                ' to the Sales table by name. When strOrderBy is Nothing or "", the query ends in
                ' "ORDER BY (SELECT NULL)", which T-SQL accepts as an ORDER BY that asks for no
                ' particular order. For example, "[fldSaleID]" produces "ORDER BY [fldSaleID]".
                Dim strSql As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], " & _
                    "[fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], " & _
                    "[fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], " & _
                    "[fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], " & _
                    "[fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], " & _
                    "[SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] " & _
                    "FROM [Sales] " & _
                    "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSql, scConnection)
                    ' CommandTimeout is in seconds, so 60 doubles the SqlCommand default of 30; a
                    ' query that runs longer fails with a SqlException, which the general Catch
                    ' wraps.
                    scCommand.CommandTimeout = 60

                    Using sdaAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(scCommand)
                        Dim dsData As clsDsSales = New clsDsSales
                        ' If the connection is closed, Fill opens it and closes it again
                        ' afterwards; if it is already open, Fill leaves it open. The rows go into
                        ' the DataTable named "Sales" inside the new clsDsSales, and a query that
                        ' matches nothing just leaves that table empty.
                        sdaAdapter.Fill(dsData, "Sales")
                        Return dsData
                    End Using
                End Using
            Catch exc As System.Threading.ThreadAbortException
                ' ThreadAbortException gets its own Catch so that the bare Throw re-raises it with
                ' its stack intact, rather than letting the general Catch below wrap it.
                TraceObject.Exception(exc)
                Throw
            Catch exc As Exception
                ' Every other exception, including ones raised inside this Try by the method's own
                ' checks, ends up here. It is reported and then wrapped, so callers find the
                ' underlying SqlException or other error in InnerException and its text appended
                ' to the new message.
                TraceObject.Exception(exc)
                Throw New ApplicationException("clsDbSales.GetDataSet: Error retrieving data from table ""Sales"": " & _
                    exc.Message, exc)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Loads a DataSet of the records from the [Sales] table with the given parameters.
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection to use.</param>
    ''' <returns>clsDsSales containing the data.</returns>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, _
        ByVal ParamArray aspParams() As SqlParameter) As clsDsSales

        ' This overload filters by equality on every parameter passed and applies no ORDER BY.
        Using TraceObject As New modPerformance.TraceObject

            Try
                Dim strSql As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], " & _
                    "[fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], " & _
                    "[fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], " & _
                    "[fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], " & _
                    "[fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], " & _
                    "[SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] " & _
                    "FROM [Sales]"
                ' lstrWhere collects one SQL condition per parameter; they are joined only after
                ' the loop so that "WHERE" is added just when at least one condition exists.
                Dim lstrWhere As New List(Of String)
                Dim sp As SqlParameter
                ' Each parameter's name serves as both the column and the placeholder. For
                ' example, a parameter named "@fldOperatorCode" yields "[fldOperatorCode] =
                ' @fldOperatorCode". Parameter names must therefore equal a Sales column name with
                ' a leading "@".
                For Each sp In aspParams
                    ' This exception is thrown inside the Try, so the general Catch wraps it. The
                    ' caller receives an ApplicationException whose InnerException carries the
                    ' "missing leading '@'" message.
                    If sp.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    ' Trim("@"c) strips "@" characters from both ends of the name, so "@fldSaleID"
                    ' becomes "fldSaleID" inside the square brackets.
                    lstrWhere.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                Next
                ' With an empty ParamArray no WHERE clause is added, and the whole Sales table is
                ' returned.
                If lstrWhere.Count > 0 Then
                    ' The conditions are joined with AND, so a row must satisfy all of them. Two
                    ' parameters @fldOperatorCode and @fldSaleComplete give " WHERE
                    ' [fldOperatorCode] = @fldOperatorCode AND [fldSaleComplete] =
                    ' @fldSaleComplete".
                    strSql &= " WHERE " & Join(lstrWhere.ToArray, " AND ")
                End If

                Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    ' AddRange adds the caller's own SqlParameter objects to this command. A
                    ' parameter object still held by another command's collection makes AddRange
                    ' throw an ArgumentException, which the general Catch wraps.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(scCommand)
                        Dim dsData As clsDsSales = New clsDsSales
                        sdaAdapter.Fill(dsData, "Sales")
                        Return dsData
                    End Using
                End Using
            Catch exc As System.Threading.ThreadAbortException
                TraceObject.Exception(exc)
                Throw
            Catch exc As Exception
                TraceObject.Exception(exc)
                Throw New ApplicationException("clsDbSales.GetDataSet: Error retrieving data from table ""Sales"": " & _
                    exc.Message, exc)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Loads a DataSet of the records from the [Sales] table with the given parameters,
    ''' using the given sort.
    ''' </summary>
    ''' <param name="strOrderBy">Sort to use when returning data.</param>
    ''' <param name="scConnection">The SqlConnection to use.</param>
    ''' <returns>clsDsSales containing the data.</returns>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
                                          ByVal scConnection As SqlClient.SqlConnection, _
        ByVal ParamArray aspParams() As SqlParameter) As clsDsSales

        ' This method combines the equality filter of GetDataSet(scConnection, aspParams) with the
        ' caller's ORDER BY text.
        Using TraceObject As New modPerformance.TraceObject

            Try
                Dim strSql As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], " & _
                    "[fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], " & _
                    "[fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], " & _
                    "[fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], " & _
                    "[fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], " & _
                    "[SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] " & _
                    "FROM [Sales]"
                Dim lstrWhere As New List(Of String)
                Dim sp As SqlParameter
                ' The names are checked and the conditions built in the order the parameters were
                ' passed, so the AND conditions appear in that order too.
                For Each sp In aspParams
                    If sp.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    lstrWhere.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                Next
                If lstrWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(lstrWhere.ToArray, " AND ")
                End If
                ' ORDER BY is appended only after any WHERE clause because SQL requires that
                ' order. With no parameters and an empty strOrderBy, the statement ends in "FROM
                ' [Sales] ORDER BY (SELECT NULL)".
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The parameter values are only sent when Fill runs the command. Until then,
                    ' changes the caller makes to a parameter's Value would still reach the query.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(scCommand)
                        Dim dsData As clsDsSales = New clsDsSales
                        sdaAdapter.Fill(dsData, "Sales")
                        Return dsData
                    End Using
                End Using
            Catch exc As System.Threading.ThreadAbortException
                TraceObject.Exception(exc)
                Throw
            Catch exc As Exception
                TraceObject.Exception(exc)
                Throw New ApplicationException("clsDbSales.GetDataSet: Error retrieving data from table ""Sales"": " & _
                    exc.Message, exc)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Loads a DataSet of the records from the [Sales] table with the given parameters
    ''' (using LIKE for String fields).
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection to use.</param>
    ''' <returns>clsDsSales containing the data.</returns>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlClient.SqlConnection, _
        ByVal ParamArray aspParams() As SqlParameter) As clsDsSales

        ' This method works like GetDataSet(scConnection, aspParams), except that string-valued
        ' parameters are compared with LIKE instead of "=".
        Using TraceObject As New modPerformance.TraceObject

            Try
                Dim strSql As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], " & _
                    "[fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], " & _
                    "[fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], " & _
                    "[fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], " & _
                    "[fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], " & _
                    "[SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] " & _
                    "FROM [Sales]"
                Dim lstrWhere As New List(Of String)
                Dim sp As SqlParameter
                For Each sp In aspParams
                    If sp.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    ' The choice depends on the runtime type of sp.Value, not on its SqlDbType.
                    ' The value is sent unchanged, so any wildcards must already be in it. For
                    ' example, Value "AB%" on "@fldSalePostcode" gives "[fldSalePostcode] LIKE
                    ' @fldSalePostcode" and matches postcodes beginning with AB. A string without
                    ' wildcards still treats "_" and "[" as pattern characters.
                    If TypeOf sp.Value Is String Then
                        lstrWhere.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
                    Else
                        ' Numbers, dates, booleans and DBNull.Value are not String, so they fall
                        ' through to a plain "=" comparison.
                        lstrWhere.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                    End If
                Next
                If lstrWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(lstrWhere.ToArray, " AND ")
                End If

                ' Apart from how the conditions are built, the query runs just as in the other
                ' methods: a 60-second timeout, the caller's parameters attached as they are, and
                ' Fill into the "Sales" table.
                Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(scCommand)
                        Dim dsData As clsDsSales = New clsDsSales
                        sdaAdapter.Fill(dsData, "Sales")
                        Return dsData
                    End Using
                End Using
            Catch exc As System.Threading.ThreadAbortException
                TraceObject.Exception(exc)
                Throw
            Catch exc As Exception
                TraceObject.Exception(exc)
                Throw New ApplicationException("clsDbSales.GetDataSet: Error retrieving data from table ""Sales"": " & _
                    exc.Message, exc)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Loads a DataSet of the records from the [Sales] table with the given parameters
    ''' (using LIKE for String fields), using the given sort.
    ''' </summary>
    ''' <param name="strOrderBy">Sort to use when returning data.</param>
    ''' <param name="scConnection">The SqlConnection to use.</param>
    ''' <returns>clsDsSales containing the data.</returns>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, _
                                              ByVal scConnection As SqlClient.SqlConnection, _
        ByVal ParamArray aspParams() As SqlParameter) As clsDsSales

        ' This method works like GetDataSetLike, with the caller's ORDER BY text appended after
        ' the WHERE clause.
        Using TraceObject As New modPerformance.TraceObject

            Try
                Dim strSql As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], " & _
                    "[fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], " & _
                    "[fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], " & _
                    "[fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], " & _
                    "[fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], " & _
                    "[SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] " & _
                    "FROM [Sales]"
                Dim lstrWhere As New List(Of String)
                Dim sp As SqlParameter
                For Each sp In aspParams
                    If sp.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    ' Mixed parameters give mixed operators. A String value for
                    ' @fldSaleComputerName and an Int64 value for @fldSalesShiftID produce
                    ' "[fldSaleComputerName] LIKE @fldSaleComputerName AND [fldSalesShiftID] =
                    ' @fldSalesShiftID".
                    If TypeOf sp.Value Is String Then
                        lstrWhere.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
                    Else
                        lstrWhere.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                    End If
                Next
                If lstrWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(lstrWhere.ToArray, " AND ")
                End If
                ' The same "(SELECT NULL)" fallback applies here as in the other sorted methods.
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(scCommand)
                        Dim dsData As clsDsSales = New clsDsSales
                        sdaAdapter.Fill(dsData, "Sales")
                        Return dsData
                    End Using
                End Using
            Catch exc As System.Threading.ThreadAbortException
                TraceObject.Exception(exc)
                Throw
            Catch exc As Exception
                TraceObject.Exception(exc)
                Throw New ApplicationException("clsDbSales.GetDataSet: Error retrieving data from table ""Sales"": " & _
                    exc.Message, exc)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Loads a DataSet containing the record from the [Sales] table with the given
    ''' fldSaleID.
    ''' </summary>
    ''' <param name="scConnection">
    ''' The SqlConnection to use.
    ''' </param>
    ''' <returns>
    ''' clsDsSales containing the record.
    ''' </returns>
    ''' <remarks>
    ''' A DataSet with the default name (clsDsSales) will be returned containing a DataTable
    ''' with the default name (Sales) and a single DataRow.
    ''' </remarks>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, _
                                      ByVal lngfldSaleID As Int64) As clsDsSales

        ' This overload selects by fldSaleID alone and builds the WHERE clause as fixed text, so
        ' no parameter names need checking.
        Using TraceObject As New modPerformance.TraceObject

            Try
                ' The filter is fixed to the single placeholder @fldSaleID, which the next Using
                ' block fills from lngfldSaleID.
                Dim strSql As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], " & _
                    "[fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], " & _
                    "[fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], " & _
                    "[fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], " & _
                    "[fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], " & _
                    "[SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] " & _
                    "FROM [Sales] " & _
                    "WHERE [fldSaleID] = @fldSaleID"
                Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the Int64 argument, so the parameter
                    ' is sent as BigInt.
                    scCommand.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)

                    Using sdaAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(scCommand)
                        Dim dsData As clsDsSales = New clsDsSales
                        ' If no row has this fldSaleID, the Sales table comes back with no rows
                        ' instead of raising an error, so callers must check the row count.
                        sdaAdapter.Fill(dsData, "Sales")
                        Return dsData
                    End Using
                End Using
            Catch exc As System.Threading.ThreadAbortException
                TraceObject.Exception(exc)
                Throw
            Catch exc As Exception
                TraceObject.Exception(exc)
                Throw New ApplicationException("clsDbSales.GetDataSet: Error retrieving data from table ""Sales"": " & _
                    exc.Message, exc)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Loads a DataSet containing the record from the [Sales] table with the given
    ''' fldSaleID, using the given sort.
    ''' </summary>
    ''' <param name="strOrderBy">Sort to use when returning data.</param>
    ''' <param name="scConnection">The SqlConnection to use.</param>
    ''' <returns>clsDsSales containing the data.</returns>
    ''' <remarks>
    ''' A DataSet with the default name (clsDsSales) will be returned containing a DataTable
    ''' with the default name (Sales) and a single DataRow.
    ''' </remarks>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
                                          ByVal scConnection As SqlClient.SqlConnection, _
                                          ByVal lngfldSaleID As Int64) As clsDsSales

        ' This method runs the same fldSaleID query as GetDataSet(scConnection, lngfldSaleID),
        ' with the caller's ORDER BY text appended after the fixed WHERE clause.
        Using TraceObject As New modPerformance.TraceObject

            Try
                ' The string literal ends "@fldSaleID " with a trailing space so that the appended
                ' "ORDER BY" does not run into the placeholder name.
                Dim strSql As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], " & _
                    "[fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], " & _
                    "[fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], " & _
                    "[fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], " & _
                    "[fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], " & _
                    "[SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] " & _
                    "FROM [Sales] " & _
                    "WHERE [fldSaleID] = @fldSaleID " & _
                    "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)

                    Using sdaAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(scCommand)
                        Dim dsData As clsDsSales = New clsDsSales
                        sdaAdapter.Fill(dsData, "Sales")
                        Return dsData
                    End Using
                End Using
            Catch exc As System.Threading.ThreadAbortException
                TraceObject.Exception(exc)
                Throw
            Catch exc As Exception
                TraceObject.Exception(exc)
                Throw New ApplicationException("clsDbSales.GetDataSet: Error retrieving data from table ""Sales"": " & _
                    exc.Message, exc)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' <para>
    ''' Loads a DataSet containing a record from the [Sales] table with the given
    ''' primary key.
    ''' </para>
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection to use.</param>
    ''' <returns>
    ''' clsDsSales containing the record.
    ''' </returns>
    ''' <remarks>
    ''' A DataSet with the default name (clsDsSales) will be returned containing a DataTable
    ''' with the default name (Sales) and a single DataRow.
    ''' </remarks>
    Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, _
                                      ByVal lngfldSaleID As Int64) As clsDsSales

        ' This method runs the same statement and parameter as GetDataSet(scConnection,
        ' lngfldSaleID); only the prefix of the wrapped error message differs, naming GetRecord.
        Using TraceObject As New modPerformance.TraceObject

            Try
                Dim strSql As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], " & _
                    "[fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], " & _
                    "[fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], " & _
                    "[fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], " & _
                    "[fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], " & _
                    "[SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] " & _
                    "FROM [Sales] " & _
                    "WHERE [fldSaleID] = @fldSaleID"
                Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    ' As in the other fldSaleID lookups, the key travels as a BigInt parameter
                    ' rather than as text inside the SQL.
                    scCommand.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)

                    Using sdaAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(scCommand)
                        Dim dsData As clsDsSales = New clsDsSales
                        sdaAdapter.Fill(dsData, "Sales")
                        Return dsData
                    End Using
                End Using
            Catch exc As System.Threading.ThreadAbortException
                TraceObject.Exception(exc)
                Throw
            Catch exc As Exception
                TraceObject.Exception(exc)
                Throw New ApplicationException("clsDbSales.GetRecord: Error retrieving data from table ""Sales"": " & _
                    exc.Message, exc)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' <para>
    ''' Loads a DataSet containing a record from the [Sales] table with the given
    ''' primary key.
    ''' </para>
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection to use.</param>
    ''' <returns>
    ''' clsDsSales containing the record.
    ''' </returns>
    ''' <remarks>
    ''' A DataSet with the default name (clsDsSales) will be returned containing a DataTable
    ''' with the default name (Sales) and a single DataRow.
    ''' </remarks>
    Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, _
                                     ByVal ParamArray aspParams() As SqlParameter) As clsDsSales

        ' This method builds the same equality filter as GetDataSet(scConnection, aspParams). The
        ' result holds every row that matches all conditions, so it may contain zero, one or many
        ' rows, depending on the parameters passed.
        Using TraceObject As New modPerformance.TraceObject

            Try
                Dim strSql As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], " & _
                    "[fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], " & _
                    "[fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], " & _
                    "[fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], " & _
                    "[fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], " & _
                    "[SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] " & _
                    "FROM [Sales]"
                Dim lstrWhere As New List(Of String)
                Dim sp As SqlParameter
                ' With no parameters this method also returns the whole Sales table, because no
                ' WHERE clause is added.
                For Each sp In aspParams
                    If sp.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    lstrWhere.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                Next
                If lstrWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(lstrWhere.ToArray, " AND ")
                End If

                Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(scCommand)
                        Dim dsData As clsDsSales = New clsDsSales
                        sdaAdapter.Fill(dsData, "Sales")
                        Return dsData
                    End Using
                End Using
            Catch exc As System.Threading.ThreadAbortException
                TraceObject.Exception(exc)
                Throw
            Catch exc As Exception
                TraceObject.Exception(exc)
                ' The error prefix names GetRecord, so failures here can be told apart in logs
                ' from the GetDataSet family.
                Throw New ApplicationException("clsDbSales.GetRecord: Error retrieving data from table ""Sales"": " & _
                    exc.Message, exc)
            End Try
        End Using
    End Function

    ''' <param name="scConnection">The SqlConnection to use.</param>
    ''' <returns>
    ''' clsDsSales containing the record.
    ''' </returns>
    ''' <remarks>
    ''' A DataSet with the default name (clsDsSales) will be returned containing a DataTable
    ''' with the default name (Sales) and a single DataRow.
    ''' </remarks>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlClient.SqlConnection, _
                                         ByVal ParamArray aspParams() As SqlParameter) As clsDsSales

        ' Parameters are handled as in GetDataSetLike: LIKE for String values and "=" for
        ' everything else, joined with AND and applied without any ORDER BY.
        Using TraceObject As New modPerformance.TraceObject

            Try
                Dim strSql As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], " & _
                    "[fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], " & _
                    "[fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], " & _
                    "[fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], " & _
                    "[fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], " & _
                    "[SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] " & _
                    "FROM [Sales]"
                Dim lstrWhere As New List(Of String)
                Dim sp As SqlParameter
                For Each sp In aspParams
                    If sp.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    ' The match is only as broad as the pattern the caller supplies; a String
                    ' value with no "%" still narrows the result much as equality would.
                    If TypeOf sp.Value Is String Then
                        lstrWhere.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
                    Else
                        lstrWhere.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                    End If
                Next
                If lstrWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(lstrWhere.ToArray, " AND ")
                End If

                Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(scCommand)
                        Dim dsData As clsDsSales = New clsDsSales
                        sdaAdapter.Fill(dsData, "Sales")
                        Return dsData
                    End Using
                End Using
            Catch exc As System.Threading.ThreadAbortException
                TraceObject.Exception(exc)
                Throw
            Catch exc As Exception
                TraceObject.Exception(exc)
                Throw New ApplicationException("clsDbSales.GetRecord: Error retrieving data from table ""Sales"": " & _
                    exc.Message, exc)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' This method returns the first row of an unfiltered SELECT over Sales, or Nothing when the
    ''' table is empty. The command runs on the caller's connection and transaction.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, _
        ByVal stTransaction As SqlClient.SqlTransaction) As clsDbSales.clsDrSales

        Using TraceObject As New modPerformance.TraceObject
            ' drReturn is declared outside the Try so that the Return after End Try can see it; if
            ' no row was read, it is still Nothing at that point.
            Dim drReturn As clsDbSales.clsDrSales = Nothing
            Try
                Dim strSql As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], " & _
                    "[fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], " & _
                    "[fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], " & _
                    "[fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], " & _
                    "[fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], " & _
                    "[SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] " & _
                    "FROM [Sales]"
                ' The transaction is passed to the command because, when the connection has a
                ' pending local transaction, SqlCommand refuses to run unless its Transaction is
                ' that transaction. Nothing is accepted only when no transaction is pending.
                Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    Using sdaAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(scCommand)
                        ' Rows are filled straight into a clsDtSales DataTable rather than into a
                        ' DataSet, so only the first row is kept and handed back.
                        Using dtData As New clsDbSales.clsDtSales
                            sdaAdapter.Fill(dtData)

                            ' With no ORDER BY in the statement, the server decides which row
                            ' arrives first when more than one is returned.
                            If dtData.Rows.Count > 0 Then
                                ' DirectCast succeeds only if clsDtSales produces clsDrSales rows;
                                ' otherwise it raises an InvalidCastException, which the general
                                ' Catch wraps.
                                drReturn = DirectCast(dtData.Rows(0), clsDbSales.clsDrSales)
                            End If
                        End Using
                    End Using
                End Using
            Catch exc As System.Threading.ThreadAbortException
                TraceObject.Exception(exc)
                Throw
            Catch exc As Exception
                TraceObject.Exception(exc)
                Throw New ApplicationException("clsDbSales.GetDataRow: Error retrieving data from table ""Sales"": " & _
                    exc.Message, exc)
            End Try
            ' A Nothing return means no row was found; errors never reach this point because both
            ' Catch blocks throw.
            Return drReturn
        End Using

    End Function

    ''' <summary>
    ''' This method combines the equality WHERE clause of GetDataSet(scConnection, aspParams) with
    ''' the transaction handling of the overload above, and returns the first matching row or
    ''' Nothing.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, _
        ByVal stTransaction As SqlClient.SqlTransaction, _
        ByVal ParamArray aspParams() As SqlParameter) As clsDbSales.clsDrSales

        Using TraceObject As New modPerformance.TraceObject
            Dim drReturn As clsDbSales.clsDrSales = Nothing
            Try
                Dim strSql As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], " & _
                    "[fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], " & _
                    "[fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], " & _
                    "[fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], " & _
                    "[fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], " & _
                    "[SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] " & _
                    "FROM [Sales]"
                Dim lstrWhere As New List(Of String)
                Dim sp As SqlParameter
                For Each sp In aspParams
                    ' A name without the leading "@" is rejected before the command is created, so
                    ' nothing is sent on the connection or transaction.
                    If sp.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    lstrWhere.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                Next
                If lstrWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(lstrWhere.ToArray, " AND ")
                End If

                ' Passing stTransaction makes the parameterised SELECT read through the caller's
                ' transaction, so it sees rows that transaction has written but not yet committed.
                Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(scCommand)
                        Using dtData As New clsDbSales.clsDtSales
                            sdaAdapter.Fill(dtData)

                            If dtData.Rows.Count > 0 Then
                                ' When several rows satisfy every condition, only the first one is
                                ' returned and the rest are discarded.
                                drReturn = DirectCast(dtData.Rows(0), clsDbSales.clsDrSales)
                            End If
                        End Using
                    End Using
                End Using
            Catch exc As System.Threading.ThreadAbortException
                TraceObject.Exception(exc)
                Throw
            Catch exc As Exception
                TraceObject.Exception(exc)
                Throw New ApplicationException("clsDbSales.GetDataRow: Error retrieving data from table ""Sales"": " & _
                    exc.Message, exc)
            End Try
            Return drReturn
        End Using

    End Function
#End Region

End Class
