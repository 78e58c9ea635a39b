' Loads rows of the Sales table into a caller's DataSet under the table name "Sales", through
' overloads that differ in three ways. They either open their own connection from
' g_strConnectionString or run on a connection the caller passes in. They filter by nothing, by a
' single fldSaleID, or by one condition per SqlParameter, where the Like variants compare string
' values with LIKE. The Sort variants also append caller-supplied ORDER BY text. Every overload
' selects the same column list through a SqlDataAdapter with a 60-second timeout, and logs any
' failure to a trace object before rethrowing it.
Imports System.Data.SqlClient
Imports System.Threading
Imports GalneVan.modGlobals

Partial Public NotInheritable Class clsDbSales

    ''' <summary>
    ''' Fill dataset from table Sales
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
        ' Filters by the given parameters, sorts by strOrderBy and uses a connection of its own.
        ' Each parameter name without its "@" is taken as a column name, so a parameter named
        ' "@fldCustomerID" filters on column [fldCustomerID]. With no parameters there is no WHERE
        ' clause and every row of Sales is returned. The trace object wraps the whole call, so it
        ' is disposed after both success and failure.
        Using tLog As New modPerformance.TraceObject()
            Try
                Dim tSQLQuery As String
                Dim tSQLWhere As New Generic.List(Of String)
                ' This column list is repeated word for word in every overload in the file, so a
                ' column added or renamed here must be changed in all of them to keep the filled
                ' table the same shape.
                tSQLQuery = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] FROM [Sales]"

                For Each tSQLParam In aspParams
                    ' A name without the leading "@" would be turned into an invalid column
                    ' reference and an unmatched placeholder, so it is rejected before any SQL is
                    ' sent. The ApplicationException thrown here is caught below and wrapped like
                    ' any other error.
                    If Not tSQLParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & tSQLParam.ParameterName)
                    Else
                        ' Trim removes "@" from both ends of the name, so "@fldOperatorCode"
                        ' becomes "[fldOperatorCode] = @fldOperatorCode". The value stays in the
                        ' parameter and is never pasted into the text.
                        tSQLWhere.Add("[" & tSQLParam.ParameterName.Trim("@") & "] = " & tSQLParam.ParameterName)
                    End If
                Next

                If tSQLWhere.Count > 0 Then
                    ' Conditions are combined with AND only, so every parameter must match. For
                    ' two parameters @fldCustomerID and @fldSaleComplete this appends " WHERE
                    ' [fldCustomerID] = @fldCustomerID AND [fldSaleComplete] = @fldSaleComplete".
                    tSQLQuery &= " WHERE " & Join(tSQLWhere.ToArray(), " AND ")
                End If

                ' strOrderBy is pasted into the SQL as it stands and must be a complete sort list,
                ' such as "[fldSaleDateTime] DESC".
                tSQLQuery &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' The connection is created and disposed here, so a call to this overload never
                ' shares a connection or transaction with the caller.
                Using tSQLConnection As New SqlClient.SqlConnection(g_strConnectionString)

                    tSQLConnection.Open()

                    Using tSQLCommand As New SqlClient.SqlCommand(tSQLQuery, tSQLConnection)
                        ' CommandTimeout is in seconds. A query still running after 60 seconds
                        ' fails, and that error is wrapped by the catch below.
                        tSQLCommand.CommandTimeout = 60
                        ' The caller's SqlParameter objects are attached to this command as they
                        ' are. A parameter already held by another command's collection is refused
                        ' by ADO.NET, so callers should pass fresh parameter objects on each call.
                        tSQLCommand.Parameters.AddRange(aspParams)

                        Using tSQLAdapter As New SqlClient.SqlDataAdapter(tSQLCommand)
                            ' Fill adds the rows to an existing "Sales" table in the DataSet, or
                            ' creates that table from the result's columns if none exists. Earlier
                            ' rows are not cleared here.
                            tSQLAdapter.Fill(dsDataSet, "Sales")
                        End Using
                    End Using

                    ' Close is only reached on success. On an exception the enclosing Using still
                    ' disposes the connection.
                    tSQLConnection.Close()

                End Using

            Catch ex As ThreadAbortException
                ' A thread abort is logged and then rethrown unchanged, so it is not turned into
                ' an ApplicationException and callers that watch for aborts still see one.
                tLog.Exception(ex)
                Throw
            Catch ex As Exception
                tLog.Exception(ex)
                ' The wrapped message names "clsDbSales.Fill" in every overload, so only the stack
                ' trace shows which overload failed. The original exception is kept as
                ' InnerException.
                Throw New ApplicationException("clsDbSales.Fill: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fill dataset from table Sales
    ''' </summary>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
        ' Works like the parameterised FillSort on its own connection, but compares string-valued
        ' parameters with LIKE and leaves the row order to the server. No ORDER BY is added.
        Using tLog As New modPerformance.TraceObject()
            Try
                Dim tSQLQuery As String
                Dim tSQLWhere As New Generic.List(Of String)
                tSQLQuery = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] FROM [Sales]"

                For Each tSQLParam In aspParams
                    If Not tSQLParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & tSQLParam.ParameterName)
                    ElseIf TypeOf (tSQLParam.Value) Is String Then
                        ' Only a parameter whose Value is a String gets LIKE, so wildcards such as
                        ' "%" in that value take effect. A value of "AB%" for @fldSalePostcode
                        ' yields "[fldSalePostcode] LIKE @fldSalePostcode" and matches postcodes
                        ' that begin with AB.
                        tSQLWhere.Add("[" & tSQLParam.ParameterName.Trim("@") & "] LIKE " & tSQLParam.ParameterName)
                    Else
                        ' Numbers, dates, Booleans and DBNull.Value are not Strings, so they fall
                        ' through to an exact "=" comparison.
                        tSQLWhere.Add("[" & tSQLParam.ParameterName.Trim("@") & "] = " & tSQLParam.ParameterName)
                    End If
                Next

                If tSQLWhere.Count > 0 Then
                    ' A mixed call with @fldCustomerID = 5 and @fldSalePostcode = "AB%" produces "
                    ' WHERE [fldCustomerID] = @fldCustomerID AND [fldSalePostcode] LIKE
                    ' @fldSalePostcode".
                    tSQLQuery &= " WHERE " & Join(tSQLWhere.ToArray(), " AND ")
                End If

                Using tSQLConnection As New SqlClient.SqlConnection(g_strConnectionString)

                    tSQLConnection.Open()

                    Using tSQLCommand As New SqlClient.SqlCommand(tSQLQuery, tSQLConnection)
                        tSQLCommand.CommandTimeout = 60
                        ' The same SqlParameter objects that decided LIKE or "=" above are bound
                        ' here, so their names and values must stay unchanged between building the
                        ' text and running it.
                        tSQLCommand.Parameters.AddRange(aspParams)

                        Using tSQLAdapter As New SqlClient.SqlDataAdapter(tSQLCommand)
                            tSQLAdapter.Fill(dsDataSet, "Sales")
                        End Using
                    End Using

                    tSQLConnection.Close()

                End Using

            Catch ex As ThreadAbortException
                tLog.Exception(ex)
                Throw
            Catch ex As Exception
                tLog.Exception(ex)
                ' Any error from building, connecting or filling is reported through the same
                ' wrapped message as the other overloads.
                Throw New ApplicationException("clsDbSales.Fill: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fill dataset from table Sales
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
        ' Combines the LIKE rule for string values with the caller's ORDER BY text and opens its
        ' own connection. The WHERE part is built exactly as in FillLike.
        Using tLog As New modPerformance.TraceObject()
            Try
                Dim tSQLQuery As String
                Dim tSQLWhere As New Generic.List(Of String)
                tSQLQuery = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] FROM [Sales]"

                For Each tSQLParam In aspParams
                    If Not tSQLParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & tSQLParam.ParameterName)
                    ElseIf TypeOf (tSQLParam.Value) Is String Then
                        tSQLWhere.Add("[" & tSQLParam.ParameterName.Trim("@") & "] LIKE " & tSQLParam.ParameterName)
                    Else
                        tSQLWhere.Add("[" & tSQLParam.ParameterName.Trim("@") & "] = " & tSQLParam.ParameterName)
                    End If
                Next

                If tSQLWhere.Count > 0 Then
                    tSQLQuery &= " WHERE " & Join(tSQLWhere.ToArray(), " AND ")
                End If

                ' ORDER BY cannot stand empty, so a null or empty strOrderBy is replaced by
                ' "(SELECT NULL)", which is valid T-SQL that sorts by a constant and leaves the
                ' row order unspecified.
                tSQLQuery &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using tSQLConnection As New SqlClient.SqlConnection(g_strConnectionString)

                    tSQLConnection.Open()

                    Using tSQLCommand As New SqlClient.SqlCommand(tSQLQuery, tSQLConnection)
                        tSQLCommand.CommandTimeout = 60
                        tSQLCommand.Parameters.AddRange(aspParams)

                        Using tSQLAdapter As New SqlClient.SqlDataAdapter(tSQLCommand)
                            tSQLAdapter.Fill(dsDataSet, "Sales")
                        End Using
                    End Using

                    tSQLConnection.Close()

                End Using

            Catch ex As ThreadAbortException
                tLog.Exception(ex)
                Throw
            Catch ex As Exception
                tLog.Exception(ex)
                Throw New ApplicationException("clsDbSales.Fill: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads the single row whose fldSaleID equals the given value, on a connection of its own. If
    ''' no row matches, nothing is added to the DataSet, and the "Sales" table is left unchanged or
    ''' created empty.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal lngfldSaleID As Int64)
        Using tLog As New modPerformance.TraceObject()
            Try
                Dim strQuery As String
                strQuery = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] FROM [Sales] WHERE [fldSaleID] = @fldSaleID"

                Using scConn As New SqlConnection(g_strConnectionString)

                    scConn.Open()

                    Using cmdSel As New SqlCommand(strQuery, scConn)
                        cmdSel.CommandTimeout = 60
                        ' AddWithValue infers the SQL type from the Int64 argument, so @fldSaleID
                        ' is sent as a bigint.
                        cmdSel.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)

                        Using adpSel As New SqlDataAdapter(cmdSel)
                            adpSel.Fill(dsDataSet, "Sales")
                        End Using
                    End Using

                    scConn.Close()

                End Using

            Catch ex As ThreadAbortException
                tLog.Exception(ex)
                Throw
            Catch ex As Exception
                tLog.Exception(ex)
                Throw New ApplicationException("clsDbSales.Fill: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same lookup by fldSaleID as the Fill above, with the caller's ORDER BY text or the "(SELECT
    ''' NULL)" fallback appended.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal lngfldSaleID As Int64)
        Using tLog As New modPerformance.TraceObject()
            Try
                Dim strQuery As String
                ' The ORDER BY text is joined directly after the fixed WHERE clause. Any error it
                ' causes appears only when the query runs, and is then wrapped by the catch below.
                strQuery = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] FROM [Sales] WHERE [fldSaleID] = @fldSaleID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scConn As New SqlConnection(g_strConnectionString)

                    scConn.Open()

                    Using cmdSel As New SqlCommand(strQuery, scConn)
                        cmdSel.CommandTimeout = 60
                        cmdSel.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)

                        Using adpSel As New SqlDataAdapter(cmdSel)
                            adpSel.Fill(dsDataSet, "Sales")
                        End Using
                    End Using

                    scConn.Close()

                End Using

            Catch ex As ThreadAbortException
                tLog.Exception(ex)
                Throw
            Catch ex As Exception
                tLog.Exception(ex)
                Throw New ApplicationException("clsDbSales.Fill: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads every row of Sales, with no filter or ORDER BY, on the caller's connection. This
    ''' overload neither opens nor closes that connection. The caller owns its lifetime and any
    ''' transaction on it.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection)
        Using tLog As New modPerformance.TraceObject()
            Try
                Dim strQuery As String
                strQuery = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] FROM [Sales]"

                Using cmdSel As New SqlCommand(strQuery, scConnection)
                    cmdSel.CommandTimeout = 60

                    Using adpSel As New SqlDataAdapter(cmdSel)
                        ' If scConnection is closed, the adapter opens it for the fill and closes
                        ' it again afterwards. If it is already open, it is left open.
                        adpSel.Fill(dsDataSet, "Sales")
                    End Using
                End Using

            Catch ex As ThreadAbortException
                tLog.Exception(ex)
                Throw
            Catch ex As Exception
                tLog.Exception(ex)
                Throw New ApplicationException("clsDbSales.Fill: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads every row of Sales on the caller's connection, ordered by strOrderBy, or in
    ''' unspecified order when strOrderBy is empty.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection)
        Using tLog As New modPerformance.TraceObject()
            Try
                Dim strQuery As String
                strQuery = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] FROM [Sales] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdSel As New SqlCommand(strQuery, scConnection)
                    cmdSel.CommandTimeout = 60

                    Using adpSel As New SqlDataAdapter(cmdSel)
                        ' The caller's connection is not disposed here. Only the command and the
                        ' adapter are released by their Using blocks.
                        adpSel.Fill(dsDataSet, "Sales")
                    End Using
                End Using

            Catch ex As ThreadAbortException
                tLog.Exception(ex)
                Throw
            Catch ex As Exception
                tLog.Exception(ex)
                Throw New ApplicationException("clsDbSales.Fill: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Builds the same "=" filter as the first FillSort but without ORDER BY, and runs it on the
    ''' caller's connection instead of opening one.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        Using tLog As New modPerformance.TraceObject()
            Try
                Dim tSQLQuery As String
                Dim tSQLWhere As New Generic.List(Of String)
                tSQLQuery = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] FROM [Sales]"

                For Each tSQLParam In aspParams
                    If Not tSQLParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & tSQLParam.ParameterName)
                    Else
                        tSQLWhere.Add("[" & tSQLParam.ParameterName.Trim("@") & "] = " & tSQLParam.ParameterName)
                    End If
                Next

                If tSQLWhere.Count > 0 Then
                    tSQLQuery &= " WHERE " & Join(tSQLWhere.ToArray(), " AND ")
                End If


                Using cmdSel As New SqlCommand(tSQLQuery, scConnection)
                    cmdSel.CommandTimeout = 60
                    ' As with the other parameter overloads, each SqlParameter must not already
                    ' belong to another command. The parameter list and the WHERE text are built
                    ' from the same array, so they always agree.
                    cmdSel.Parameters.AddRange(aspParams)

                    Using adpSel As New SqlDataAdapter(cmdSel)
                        adpSel.Fill(dsDataSet, "Sales")
                    End Using
                End Using

            Catch ex As ThreadAbortException
                tLog.Exception(ex)
                Throw
            Catch ex As Exception
                tLog.Exception(ex)
                Throw New ApplicationException("clsDbSales.Fill: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Equality filter plus the caller's ORDER BY, on the caller's connection. Apart from where the
    ''' connection comes from, the SQL it runs is the same as the first FillSort's.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        Using tLog As New modPerformance.TraceObject()
            Try
                Dim tSQLQuery As String
                Dim tSQLWhere As New Generic.List(Of String)
                tSQLQuery = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] FROM [Sales]"

                For Each tSQLParam In aspParams
                    If Not tSQLParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & tSQLParam.ParameterName)
                    Else
                        tSQLWhere.Add("[" & tSQLParam.ParameterName.Trim("@") & "] = " & tSQLParam.ParameterName)
                    End If
                Next

                If tSQLWhere.Count > 0 Then
                    tSQLQuery &= " WHERE " & Join(tSQLWhere.ToArray(), " AND ")
                End If

                ' With both a filter and sort text, the statement ends up as SELECT … FROM [Sales]
                ' WHERE … ORDER BY strOrderBy, and with no filter the WHERE part is simply absent.
                tSQLQuery &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdSel As New SqlCommand(tSQLQuery, scConnection)
                    cmdSel.CommandTimeout = 60
                    cmdSel.Parameters.AddRange(aspParams)

                    Using adpSel As New SqlDataAdapter(cmdSel)
                        adpSel.Fill(dsDataSet, "Sales")
                    End Using
                End Using

            Catch ex As ThreadAbortException
                tLog.Exception(ex)
                Throw
            Catch ex As Exception
                tLog.Exception(ex)
                Throw New ApplicationException("clsDbSales.Fill: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' LIKE for string-valued parameters and "=" for others, run on the caller's connection, with
    ''' no ORDER BY.
    ''' </summary>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        Using tLog As New modPerformance.TraceObject()
            Try
                Dim tSQLQuery As String
                Dim tSQLWhere As New Generic.List(Of String)
                tSQLQuery = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] FROM [Sales]"

                For Each tSQLParam In aspParams
                    If Not tSQLParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & tSQLParam.ParameterName)
                    ElseIf TypeOf (tSQLParam.Value) Is String Then
                        tSQLWhere.Add("[" & tSQLParam.ParameterName.Trim("@") & "] LIKE " & tSQLParam.ParameterName)
                    Else
                        tSQLWhere.Add("[" & tSQLParam.ParameterName.Trim("@") & "] = " & tSQLParam.ParameterName)
                    End If
                Next

                If tSQLWhere.Count > 0 Then
                    tSQLQuery &= " WHERE " & Join(tSQLWhere.ToArray(), " AND ")
                End If

                Using cmdSel As New SqlCommand(tSQLQuery, scConnection)
                    cmdSel.CommandTimeout = 60
                    cmdSel.Parameters.AddRange(aspParams)

                    Using adpSel As New SqlDataAdapter(cmdSel)
                        ' Rows are appended to the DataSet's "Sales" table. A caller filling
                        ' repeatedly into the same DataSet will collect the results of every call,
                        ' unless the table's key or the caller's own clearing prevents that.
                        adpSel.Fill(dsDataSet, "Sales")
                    End Using
                End Using

            Catch ex As ThreadAbortException
                tLog.Exception(ex)
                Throw
            Catch ex As Exception
                tLog.Exception(ex)
                Throw New ApplicationException("clsDbSales.Fill: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' LIKE for string values, the caller's ORDER BY, and the caller's connection. The query text
    ''' is built exactly as in the connection-owning FillLikeSort.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        Using tLog As New modPerformance.TraceObject()
            Try
                Dim tSQLQuery As String
                Dim tSQLWhere As New Generic.List(Of String)
                tSQLQuery = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] FROM [Sales]"

                For Each tSQLParam In aspParams
                    If Not tSQLParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & tSQLParam.ParameterName)
                    ElseIf TypeOf (tSQLParam.Value) Is String Then
                        tSQLWhere.Add("[" & tSQLParam.ParameterName.Trim("@") & "] LIKE " & tSQLParam.ParameterName)
                    Else
                        tSQLWhere.Add("[" & tSQLParam.ParameterName.Trim("@") & "] = " & tSQLParam.ParameterName)
                    End If
                Next

                If tSQLWhere.Count > 0 Then
                    tSQLQuery &= " WHERE " & Join(tSQLWhere.ToArray(), " AND ")
                End If

                ' The same empty-text rule applies here: an empty strOrderBy yields "ORDER BY
                ' (SELECT NULL)" rather than no ORDER BY at all.
                tSQLQuery &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdSel As New SqlCommand(tSQLQuery, scConnection)
                    cmdSel.CommandTimeout = 60
                    cmdSel.Parameters.AddRange(aspParams)

                    Using adpSel As New SqlDataAdapter(cmdSel)
                        adpSel.Fill(dsDataSet, "Sales")
                    End Using
                End Using

            Catch ex As ThreadAbortException
                tLog.Exception(ex)
                Throw
            Catch ex As Exception
                tLog.Exception(ex)
                Throw New ApplicationException("clsDbSales.Fill: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Looks up one sale by fldSaleID on the caller's connection. The connection's state is handled
    ''' by the adapter as in the other overloads that take a connection.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal lngfldSaleID As Int64)
        Using tLog As New modPerformance.TraceObject()
            Try
                Dim strQuery As String
                strQuery = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] FROM [Sales] WHERE [fldSaleID] = @fldSaleID"

                Using cmdSel As New SqlCommand(strQuery, scConnection)
                    cmdSel.CommandTimeout = 60
                    ' The ID is passed as a bigint parameter rather than joined into the text, so
                    ' the value never changes the shape of the query.
                    cmdSel.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)

                    Using adpSel As New SqlDataAdapter(cmdSel)
                        adpSel.Fill(dsDataSet, "Sales")
                    End Using
                End Using

            Catch ex As ThreadAbortException
                tLog.Exception(ex)
                Throw
            Catch ex As Exception
                tLog.Exception(ex)
                ' Only failures raised inside the Try are wrapped. A connection the caller passed
                ' in is not closed on failure, so the caller must still dispose it.
                Throw New ApplicationException("clsDbSales.Fill: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

End Class
