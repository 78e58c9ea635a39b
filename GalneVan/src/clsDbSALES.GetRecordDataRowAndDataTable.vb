' Reads rows of the SALES table into typed data objects in three shapes: a clsDsSALES data set
' filled under the table name SALES, a single clsDrSALES row, or a whole clsDtSALES table. The
' GetRecord methods open and close their own connection from g_strConnectionString, while the
' GetDataRow and GetDataTable methods run on a connection the caller passes in. Filtered variants
' build their WHERE clause from the names of the SqlParameter objects given, one condition per
' parameter joined with AND, and the Like variants switch string-valued parameters to LIKE. Every
' method selects the same nineteen columns and uses a five-second command timeout. Every method
' also wraps any failure other than a thread abort in an ApplicationException that keeps the
' original as its inner exception.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports GalneVan.modGlobals

Partial Public NotInheritable Class clsDbSALES
    ''' <summary>
    ''' Fetches one sale by its key into a new clsDsSALES. When the key is absent, the data set's
    ''' SALES table is simply empty, and the method still returns the data set rather than Nothing.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal lngfldSaleID As Long) As clsDsSALES
        ' The trace object spans the whole call, including the Return, and receives any exception
        ' before it leaves the method.
        Using PCS = New modPerformance.TraceObject
            Dim ds As clsDsSALES
            Try
                ' The key goes in as a parameter rather than being spliced into the text, so the
                ' statement text is the same for every key.
                Const strSQL As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold], [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal] FROM [SALES] WHERE [fldSaleID] = @fldSaleID"

                ' This overload owns its connection: it is built from the global connection
                ' string, opened here, and disposed when the block ends, even on error.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        ' Five seconds; a slower query fails with a timeout error that the general
                        ' Catch below rewraps.
                        scCommand.CommandTimeout = 5

                        ' AddWithValue infers the SQL type from the Long argument, so the key is
                        ' sent as a bigint.
                        scCommand.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)

                        Using daAdapter As New SqlDataAdapter(scCommand)
                            ds = New clsDsSALES()
                            ' Fill loads the result into the data set's table named SALES,
                            ' creating that table if the data set has none by that name.
                            daAdapter.Fill(ds, "SALES")
                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                ' A thread abort is logged and rethrown unchanged, so it keeps its own type
                ' instead of being wrapped like other failures.
                PCS.Exception(ex)
                Throw

            Catch ex As Exception
                PCS.Exception(ex)
                ' Other errors become an ApplicationException naming the method and table, with
                ' the original kept as the inner exception for its stack trace and SQL details.
                Throw New ApplicationException("clsDbSALES.GetRecord: Error retrieving data from table ""SALES"": " & ex.Message, ex)
            End Try
            ' Reached only after a successful fill, so ds is always assigned here.
            Return ds
        End Using
    End Function

    ''' <summary>
    ''' Fetches the rows whose columns equal all of the given parameter values at once, into a new
    ''' clsDsSALES on a connection of its own.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlParameter) As clsDsSALES
        Using PCS = New modPerformance.TraceObject
            Dim ds As clsDsSALES
            Try
                Dim strSQL As String
                Dim lstWHERE As New List(Of String)
                Dim spParam As SqlParameter

                strSQL = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold], [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal] FROM [SALES]"
                ' Each parameter name doubles as a column name: @fldCustomerID yields
                ' [fldCustomerID] = @fldCustomerID, so names must match SALES columns exactly
                ' apart from the @.
                For Each spParam In aspParams
                    ' This check runs inside the Try, so a bad name reaches the caller wrapped by
                    ' the general Catch, with this message both as the inner exception and inside
                    ' the outer text.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Trim strips @ from both ends of the name, not only the leading one.
                    lstWHERE.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                ' With no parameters the WHERE clause is left out and every row of SALES is
                ' returned.
                If lstWHERE.Count > 0 Then
                    ' Example: @fldCustomerID and @fldSaleComplete give WHERE [fldCustomerID] =
                    ' @fldCustomerID AND [fldSaleComplete] = @fldSaleComplete.
                    strSQL &= " WHERE " & Join(lstWHERE.ToArray, " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5

                        ' The same objects that named the columns now supply the values, so each
                        ' placeholder in the built text finds its match. A SqlParameter can belong
                        ' to only one parameter collection at a time, so an object already
                        ' attached to another command is refused here.
                        scCommand.Parameters().AddRange(aspParams)

                        Using daAdapter As New SqlDataAdapter(scCommand)
                            ds = New clsDsSALES()
                            daAdapter.Fill(ds, "SALES")
                        End Using
                    End Using
                    ' Closes before the Using disposes the connection; disposal alone would also
                    ' close it.
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                PCS.Exception(ex)
                Throw

            Catch ex As Exception
                PCS.Exception(ex)
                Throw New ApplicationException("clsDbSALES.GetRecord: Error retrieving data from table ""SALES"": " & ex.Message, ex)
            End Try
            Return ds
        End Using
    End Function

    ''' <summary>
    ''' Works like the parameter overload of GetRecord, except that string values are compared with
    ''' LIKE. The caller therefore puts wildcards such as % into the value itself.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsSALES
        Using PCS = New modPerformance.TraceObject
            Dim ds As clsDsSALES
            Try
                Dim strSQL As String
                Dim lstWHERE As New List(Of String)
                Dim spParam As SqlParameter

                strSQL = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold], [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal] FROM [SALES]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The choice rests on the runtime type of Value, not on the parameter's
                    ' SqlDbType. A string gives LIKE; anything else, including a Nothing or DBNull
                    ' value, gives =.
                    If TypeOf spParam.Value Is String Then
                        ' Example: @fldSalePostcode with value 'AB1%' gives [fldSalePostcode] LIKE
                        ' @fldSalePostcode and matches every postcode starting AB1. A value with
                        ' no wildcard acts much like equality.
                        lstWHERE.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWHERE.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWHERE.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWHERE.ToArray, " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5

                        scCommand.Parameters().AddRange(aspParams)

                        Using daAdapter As New SqlDataAdapter(scCommand)
                            ds = New clsDsSALES()
                            daAdapter.Fill(ds, "SALES")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                PCS.Exception(ex)
                Throw
            Catch ex As Exception
                PCS.Exception(ex)
                Throw New ApplicationException("clsDbSALES.GetRecord: Error retrieving data from table ""SALES"": " & ex.Message, ex)
            End Try
            Return ds
        End Using
    End Function

    ''' <summary>
    ''' Loads every row of SALES through the caller's connection and returns only the first, or
    ''' Nothing when the table is empty.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDrSALES
        Using PCS = New modPerformance.TraceObject
            Dim drData As clsDrSALES = Nothing

            Try
                Dim strSQL As String

                strSQL = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold], [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal] FROM [SALES]"

                ' The connection belongs to the caller and is not disposed here. Fill opens it if
                ' it is closed and closes it again afterwards, and it leaves an already open
                ' connection open.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5

                    Using daAdapter As New SqlDataAdapter(scCommand)
                        Using dt As New clsDtSALES
                            daAdapter.Fill(dt)
                            ' There is no ORDER BY, so which row comes first is up to the server
                            ' and may differ between calls.
                            If dt.Rows.Count > 0 Then
                                drData = dt.Rows(0)  ' if more than 1 row found, only the 1st is loaded
                            End If
                        End Using
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                PCS.Exception(ex)
                Throw

            Catch ex As Exception
                PCS.Exception(ex)
                Throw New ApplicationException("clsDbSALES.GetDataRow: Error retrieving data from table ""SALES"": " & ex.Message, ex)
            End Try
            Return drData
        End Using
    End Function

    ''' <summary>
    ''' Returns the first row that matches every parameter by equality. The WHERE clause is built
    ''' the same way as in the GetRecord parameter overload, but the query runs on the caller's
    ''' connection.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrSALES
        Using PCS = New modPerformance.TraceObject
            Dim drData As clsDrSALES = Nothing

            Try
                Dim strSQL As String
                Dim lstWHERE As New List(Of String)
                Dim spParam As SqlParameter

                strSQL = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold], [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal] FROM [SALES]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lstWHERE.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                ' With no parameters this reduces to the unfiltered overload above.
                If lstWHERE.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWHERE.ToArray, " AND ")
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5

                    scCommand.Parameters().AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(scCommand)
                        Using dt As New clsDtSALES
                            daAdapter.Fill(dt)
                            ' Fill still reads every matching row into the table; only the first
                            ' is handed back, and the rest are dropped.
                            If dt.Rows.Count > 0 Then
                                drData = dt.Rows(0)  ' if more than 1 row found, only the 1st is loaded
                            End If
                        End Using
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                PCS.Exception(ex)
                Throw

            Catch ex As Exception
                PCS.Exception(ex)
                Throw New ApplicationException("clsDbSALES.GetDataRow: Error retrieving data from table ""SALES"": " & ex.Message, ex)
            End Try
            Return drData
        End Using
    End Function

    ''' <summary>
    ''' Returns the first matching row on the caller's connection, using LIKE for string values and
    ''' = for all others.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrSALES
        Using PCS = New modPerformance.TraceObject
            Dim drData As clsDrSALES = Nothing

            Try
                Dim strSQL As String
                Dim lstWHERE As New List(Of String)
                Dim spParam As SqlParameter

                strSQL = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold], [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal] FROM [SALES]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Example: @fldOperatorCode = 'A%' and @fldSaleComplete = True give
                    ' [fldOperatorCode] LIKE @fldOperatorCode AND [fldSaleComplete] =
                    ' @fldSaleComplete.
                    If TypeOf spParam.Value Is String Then
                        lstWHERE.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWHERE.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWHERE.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWHERE.ToArray, " AND ")
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5

                    scCommand.Parameters().AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(scCommand)
                        Using dt As New clsDtSALES
                            daAdapter.Fill(dt)
                            If dt.Rows.Count > 0 Then
                                drData = dt.Rows(0)  ' if more than 1 row found, only the 1st is loaded
                            End If
                        End Using
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                PCS.Exception(ex)
                Throw

            Catch ex As Exception
                PCS.Exception(ex)
                Throw New ApplicationException("clsDbSALES.GetDataRow: Error retrieving data from table ""SALES"": " & ex.Message, ex)
            End Try
            Return drData
        End Using
    End Function


    ''' <summary>
    ''' Returns the sale with the given key on the caller's connection, or Nothing when no row has
    ''' that key.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal lngfldSaleID As Long) As clsDrSALES
        Using PCS = New modPerformance.TraceObject
            Dim drData As clsDrSALES = Nothing

            Try
                Const strSQL As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold], [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal] FROM [SALES] WHERE [fldSaleID] = @fldSaleID"

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5

                    ' Sent as a bigint, inferred from the Long argument.
                    scCommand.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)

                    Using daAdapter As New SqlDataAdapter(scCommand)
                        Using dt As New clsDtSALES
                            daAdapter.Fill(dt)
                            ' A missing key yields an empty table and so a Nothing result, not an
                            ' exception, so callers must test for Nothing.
                            If dt.Rows.Count > 0 Then
                                drData = dt.Rows(0)  ' if more than 1 row found, only the 1st is loaded
                            End If
                        End Using
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                PCS.Exception(ex)
                Throw

            Catch ex As Exception
                PCS.Exception(ex)
                Throw New ApplicationException("clsDbSALES.GetDataRow: Error retrieving data from table ""SALES"": " & ex.Message, ex)
            End Try
            Return drData
        End Using
    End Function


    ''' <summary>
    ''' Returns all rows of SALES in a new clsDtSALES, which is empty rather than Nothing when the
    ''' table has no rows.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As clsDtSALES
        Using PCS = New modPerformance.TraceObject
            Try
                Const strSQL As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold], [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal] FROM [SALES]"

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5

                    Using daAdapter As New SqlDataAdapter(scCommand)
                        Dim dt = New clsDtSALES()
                        daAdapter.Fill(dt)
                        ' Returning from inside the Using blocks still disposes the adapter and
                        ' the command. The table is not disposed and passes to the caller.
                        Return dt
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                PCS.Exception(ex)
                Throw

            Catch ex As Exception
                PCS.Exception(ex)
                Throw New ApplicationException("clsDbSALES.GetDataTable: Error retrieving data from table ""SALES"": " & ex.Message, ex)
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Returns all rows, sorted by ORDER BY text from the caller that is checked before it is
    ''' placed into the statement.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDtSALES
        Using PCS = New modPerformance.TraceObject
            Try
                ' ORDER BY cannot take a parameter, so the text is spliced in. The pattern admits
                ' only a comma-separated list of names, each optionally bracketed and optionally
                ' followed by ASC or DESC in any case. Example: 'fldSaleDateTime DESC,
                ' [fldSaleID]' passes, while 'fldSaleID + 1', 'dbo.fldSaleID' and an empty string
                ' fail.
                If Not Regex.IsMatch(strOrderBy, "^\s*\[?\w+\]?(\s+(ASC|DESC))?(\s*,\s*\[?\w+\]?(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase) Then Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                ' The pattern checks form only, so a name that is not a SALES column passes here
                ' and is rejected by the server, and that error arrives wrapped by the general
                ' Catch. A Nothing sort text makes Regex.IsMatch throw, which is wrapped the same
                ' way.
                Dim strSQL As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold], [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal] FROM [SALES] ORDER BY " & strOrderBy

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5

                    Using daAdapter As New SqlDataAdapter(scCommand)
                        Dim dt = New clsDtSALES()
                        daAdapter.Fill(dt)
                        Return dt
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                PCS.Exception(ex)
                Throw

            Catch ex As Exception
                PCS.Exception(ex)
                Throw New ApplicationException("clsDbSALES.GetDataTable: Error retrieving data from table ""SALES"": " & ex.Message, ex)
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Returns every row matching all parameters by equality, or the whole of SALES when none are
    ''' given.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtSALES
        Using PCS = New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim lstWHERE As New List(Of String)
                Dim spParam As SqlParameter

                strSQL = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold], [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal] FROM [SALES]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lstWHERE.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                If lstWHERE.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWHERE.ToArray, " AND ")
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5

                    scCommand.Parameters().AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(scCommand)
                        Dim dt = New clsDtSALES()
                        daAdapter.Fill(dt)
                        Return dt
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                PCS.Exception(ex)
                Throw

            Catch ex As Exception
                PCS.Exception(ex)
                Throw New ApplicationException("clsDbSALES.GetDataTable: Error retrieving data from table ""SALES"": " & ex.Message, ex)
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Combines the equality filter with a checked sort: the WHERE clause is built first, and ORDER
    ''' BY is appended after it.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtSALES
        Using PCS = New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim lstWHERE As New List(Of String)
                Dim spParam As SqlParameter

                strSQL = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold], [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal] FROM [SALES]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lstWHERE.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                If lstWHERE.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWHERE.ToArray, " AND ")
                End If
                ' The sort text is checked only after the parameters, so a parameter without @ is
                ' reported first when both are wrong. No command runs until both checks pass.
                If Not Regex.IsMatch(strOrderBy, "^\s*\[?\w+\]?(\s+(ASC|DESC))?(\s*,\s*\[?\w+\]?(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase) Then Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                ' Example: @fldSalesShiftID with sort 'fldSaleDateTime DESC' yields WHERE
                ' [fldSalesShiftID] = @fldSalesShiftID ORDER BY fldSaleDateTime DESC.
                strSQL &= " ORDER BY " & strOrderBy

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5

                    scCommand.Parameters().AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(scCommand)
                        Dim dt = New clsDtSALES()
                        daAdapter.Fill(dt)
                        Return dt
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                PCS.Exception(ex)
                Throw

            Catch ex As Exception
                PCS.Exception(ex)
                Throw New ApplicationException("clsDbSALES.GetDataTable: Error retrieving data from table ""SALES"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns every row matching the parameters, with LIKE for string values and = for the rest.
    ''' Passing no parameters returns the whole table.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtSALES
        Using PCS = New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim lstWHERE As New List(Of String)
                Dim spParam As SqlParameter

                strSQL = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold], [fldSaleHoldComment], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal] FROM [SALES]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    ' A string value with no wildcard still goes through LIKE, where %, _ and [
                    ' keep their pattern meaning. Literal text containing those characters must
                    ' therefore be escaped by the caller.
                    If TypeOf spParam.Value Is String Then
                        lstWHERE.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWHERE.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWHERE.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWHERE.ToArray, " AND ")
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5

                    scCommand.Parameters().AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(scCommand)
                        Dim dt = New clsDtSALES()
                        daAdapter.Fill(dt)
                        ' The rows come back in no set order because no ORDER BY is added, and the
                        ' Like variants have no sort option.
                        Return dt
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                PCS.Exception(ex)
                Throw
            Catch ex As Exception
                PCS.Exception(ex)
                Throw New ApplicationException("clsDbSALES.GetDataTable: Error retrieving data from table ""SALES"": " & ex.Message, ex)
            End Try
        End Using
    End Function

End Class
