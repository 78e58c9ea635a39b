' Reads rows of the SalesProducts table through ADO.NET into typed sales-product tables, rows and
' a data set. Every query starts from the same fixed column list. The variants differ in where the
' connection comes from, whether caller parameters become a WHERE clause, whether string values
' match by LIKE or by equality, and whether an ORDER BY is appended. In the parameter-driven
' variants, each column name is taken from its parameter's name, so the SqlParameter objects both
' shape the SQL text and carry the values. Every method logs failures on its trace object and
' rethrows them, wrapping all failures except thread aborts in ApplicationException.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbSalesProducts

#Region "Get - SELECT"

    ''' <summary> Return a DataSet of records from the table </summary>
    Friend Shared Function GetRecordLike(ParamArray aspParams() As SqlClient.SqlParameter) As clsDsSalesProducts
        ' The trace object encloses the whole call, so its scope covers building the SQL,
        ' executing it and failing. The catch blocks report to it before the Using disposes it.
        Using objTrace As New modPerformance.TraceObject()
            Try

                ' Holds one condition per parameter. The conditions are later joined with AND, so
                ' a row must satisfy every one of them.
                Dim strParams As New List(Of String)
                Dim strSQL As String = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"
                Dim dstData As clsDsSalesProducts = Nothing

                ' Each parameter name doubles as its column name. A parameter "@ScannedBarcode"
                ' holding "12%" yields "[ScannedBarcode] LIKE @ScannedBarcode", and "@fldSaleID"
                ' holding 42 yields "[fldSaleID] = @fldSaleID". Only the name is spliced into the
                ' text; the value travels as a bound parameter.
                For Each spParamField As SqlClient.SqlParameter In aspParams
                    ' Without a leading '@', a name such as "fldSaleID" would produce "[fldSaleID]
                    ' = fldSaleID", which compares the column with itself instead of with a
                    ' parameter. The exception thrown here is caught below and wrapped like any
                    ' other failure.
                    If Not spParamField.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParamField.ParameterName)

                    ' String values use LIKE, so callers can pass % and _ wildcards; a string
                    ' without wildcards matches much as equality would. Any other type, including
                    ' DBNull, takes the '=' branch, and under standard SQL null rules "= NULL" is
                    ' true for no row.
                    If TypeOf spParamField.Value Is System.String Then
                        strParams.Add("[" & spParamField.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParamField.ParameterName)
                    Else
                        strParams.Add("[" & spParamField.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParamField.ParameterName)
                    End If
                Next

                ' When no parameters are given, no WHERE is added and every row in the table is
                ' returned.
                If strParams.Count > 0 Then strSQL &= " WHERE " & String.Join(" AND ", strParams.ToArray())

                ' This method opens its own connection from the global connection string instead
                ' of taking the caller's, so it needs no connection argument. The Using block
                ' closes the connection even when Fill throws.
                Using scnConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scnConnection.Open()

                    Using scmCommand As New SqlClient.SqlCommand(strSQL, scnConnection)
                        ' The timeout is in seconds. A query that runs longer than a minute raises
                        ' a SqlException, which is wrapped below.
                        scmCommand.CommandTimeout = 60
                        ' The same objects that named the columns are bound here, so every
                        ' placeholder in the WHERE text gets a value. A SqlParameter can belong to
                        ' only one parameter collection, so callers should pass new parameter
                        ' objects on each call.
                        scmCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                            ' Fill maps the result set to the data set table named
                            ' "SalesProducts". When nothing matches, that table is simply empty
                            ' and the data set is still returned rather than Nothing.
                            dstData = New clsDsSalesProducts

                            sdaAdapter.Fill(dstData, "SalesProducts")
                        End Using
                    End Using

                    scnConnection.Close()
                End Using

                Return dstData

            Catch objException As System.Threading.ThreadAbortException
                ' Thread aborts are logged and rethrown unchanged, so callers see the abort itself
                ' rather than an ApplicationException wrapping it.
                objTrace.Exception(objException)
                Throw

            Catch objException As Exception
                ' All other failures are logged and rethrown as ApplicationException, with the
                ' original kept as the inner exception. These include a bad parameter name,
                ' connection errors, timeouts and SQL errors.
                objTrace.Exception(objException)


                Throw New ApplicationException("clsDbSalesProducts.GetRecord: Error retrieving data from table ""SalesProducts"": " & objException.Message, objException)
            End Try
        End Using
    End Function

    ''' <summary> Return a DataRow object of a record in the database </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection) As clsDbSalesProducts.clsDrSalesProducts
        ' This method reads through the caller's connection. SqlDataAdapter.Fill opens a closed
        ' connection and closes it again afterwards, and it leaves an already open connection
        ' open.
        Using objTrace As New modPerformance.TraceObject()
            Try

                Dim drDataRow As clsDbSalesProducts.clsDrSalesProducts = Nothing
                ' The query has no WHERE and no ORDER BY, so it returns the whole table and the
                ' row kept is whichever one the server delivers first.
                Dim strSQL As String = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"

                Using scmCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scmCommand.CommandTimeout = 60

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                        ' The typed table makes Fill create rows of the typed row class, and the
                        ' DirectCast below depends on that.
                        Using dtbSalesProducts As New clsDbSalesProducts.clsDtSalesProducts
                            sdaAdapter.Fill(dtbSalesProducts)

                            ' An empty table leaves drDataRow as Nothing, so callers must test for
                            ' Nothing instead of expecting an exception.
                            If dtbSalesProducts.Rows.Count > 0 Then drDataRow = DirectCast(dtbSalesProducts.Rows(0), clsDbSalesProducts.clsDrSalesProducts)
                        End Using
                    End Using
                End Using

                Return drDataRow

            Catch objException As System.Threading.ThreadAbortException
                ' A thread abort keeps its own type; it is only logged before being rethrown.
                objTrace.Exception(objException)
                Throw

            Catch objException As Exception
                ' Any other failure is logged and then wrapped, so callers only need to catch
                ' ApplicationException.
                objTrace.Exception(objException)


                Throw New ApplicationException("clsDbSalesProducts.GetDataRow: Error retrieving data from table ""SalesProducts"": " & objException.Message, objException)
            End Try
        End Using
    End Function

    ''' <summary> Return a DataRow object of the first record in the database with the parameters provided </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDbSalesProducts.clsDrSalesProducts
        ' This is the equality-only counterpart of GetDataRowLike: every parameter, string or not,
        ' becomes "[column] = @column". Called with no parameters, it behaves like the unfiltered
        ' overload above.
        Using objTrace As New modPerformance.TraceObject()
            Try

                Dim drDataRow As clsDbSalesProducts.clsDrSalesProducts = Nothing
                Dim strParams As New List(Of String)
                Dim strSQL As String = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"

                For Each spParamField As SqlClient.SqlParameter In aspParams
                    ' The name must start with '@', because trimming it off is how the column name
                    ' is formed.
                    If Not spParamField.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParamField.ParameterName)

                    ' For example, "@fldSaleProductCode" holding "A1%" gives "[fldSaleProductCode]
                    ' = @fldSaleProductCode". Unlike the Like variants, the "%" here is compared
                    ' literally.
                    strParams.Add("[" & spParamField.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParamField.ParameterName)
                Next

                If strParams.Count > 0 Then strSQL &= " WHERE " & String.Join(" AND ", strParams.ToArray())

                Using scmCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scmCommand.CommandTimeout = 60
                    ' Binding the caller's parameter objects supplies the value for each "= @name"
                    ' placeholder built above.
                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                        Using dtbSalesProducts As New clsDbSalesProducts.clsDtSalesProducts
                            sdaAdapter.Fill(dtbSalesProducts)

                            ' The query has no ORDER BY, so when several rows match, the query
                            ' does not fix which one comes first. Callers wanting a predictable
                            ' row should filter tightly enough that at most one row matches.
                            If dtbSalesProducts.Rows.Count > 0 Then drDataRow = DirectCast(dtbSalesProducts.Rows(0), clsDbSalesProducts.clsDrSalesProducts)
                        End Using
                    End Using
                End Using

                Return drDataRow

            Catch objException As System.Threading.ThreadAbortException
                objTrace.Exception(objException)
                ' A thread abort is rethrown as is after logging.
                Throw

            Catch objException As Exception
                ' Any other failure is logged and wrapped with the method prefix.
                objTrace.Exception(objException)


                Throw New ApplicationException("clsDbSalesProducts.GetDataRow: Error retrieving data from table ""SalesProducts"": " & objException.Message, objException)
            End Try
        End Using
    End Function

    ''' <summary> Return a DataRow object of the first record in the database with the parameters provided </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDbSalesProducts.clsDrSalesProducts
        ' Applies the same condition rules as GetRecordLike, but runs on the caller's connection
        ' and keeps only the first matching row.
        Using objTrace As New modPerformance.TraceObject()
            Try

                Dim drDataRow As clsDbSalesProducts.clsDrSalesProducts = Nothing
                Dim strParams As New List(Of String)
                Dim strSQL As String = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"

                For Each spParamField As SqlClient.SqlParameter In aspParams
                    ' A missing '@' is rejected before any SQL is sent.
                    If Not spParamField.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParamField.ParameterName)

                    ' The LIKE or '=' choice depends only on the runtime type of the value, not on
                    ' the column. A numeric column filtered with a string value would therefore
                    ' still get LIKE.
                    If TypeOf spParamField.Value Is System.String Then
                        strParams.Add("[" & spParamField.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParamField.ParameterName)
                    Else
                        strParams.Add("[" & spParamField.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParamField.ParameterName)
                    End If
                Next

                If strParams.Count > 0 Then strSQL &= " WHERE " & String.Join(" AND ", strParams.ToArray())

                Using scmCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scmCommand.CommandTimeout = 60
                    ' Every parameter passed in is bound, including those whose values are not
                    ' strings.
                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                        Using dtbSalesProducts As New clsDbSalesProducts.clsDtSalesProducts
                            sdaAdapter.Fill(dtbSalesProducts)

                            ' Returns Nothing when no row satisfies all the conditions.
                            If dtbSalesProducts.Rows.Count > 0 Then drDataRow = DirectCast(dtbSalesProducts.Rows(0), clsDbSalesProducts.clsDrSalesProducts)
                        End Using
                    End Using
                End Using

                Return drDataRow

            Catch objException As System.Threading.ThreadAbortException
                objTrace.Exception(objException)
                ' A thread abort keeps its type after being logged.
                Throw

            Catch objException As Exception
                ' Other failures are logged and wrapped in ApplicationException.
                objTrace.Exception(objException)


                Throw New ApplicationException("clsDbSalesProducts.GetDataRow: Error retrieving data from table ""SalesProducts"": " & objException.Message, objException)
            End Try
        End Using
    End Function


    ''' <summary> Return a DataRow object of a record in the database </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal lngfldSaleID As Int64, ByVal intfldSaleProductID As Int32) As clsDbSalesProducts.clsDrSalesProducts
        ' Looks up a row by the pair fldSaleID and fldSaleProductID. The SQL text is fixed, and
        ' only the two values vary.
        Using objTrace As New modPerformance.TraceObject()
            Try

                Dim drDataRow As clsDbSalesProducts.clsDrSalesProducts = Nothing
                ' Both columns are tested with AND, so a row must match the sale number and the
                ' product number together.
                Dim strSQL As String = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts] WHERE [fldSaleID] = @fldSaleID AND [fldSaleProductID] = @fldSaleProductID"

                Using scmCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scmCommand.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the .NET type, so the Int64 is sent as
                    ' bigint and the Int32 as int.
                    scmCommand.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                    scmCommand.Parameters.AddWithValue("@fldSaleProductID", intfldSaleProductID)

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                        Using dtbSalesProducts As New clsDbSalesProducts.clsDtSalesProducts
                            sdaAdapter.Fill(dtbSalesProducts)

                            ' Returns Nothing when no row has this pair of values.
                            If dtbSalesProducts.Rows.Count > 0 Then drDataRow = DirectCast(dtbSalesProducts.Rows(0), clsDbSalesProducts.clsDrSalesProducts)
                        End Using
                    End Using
                End Using

                Return drDataRow

            Catch objException As System.Threading.ThreadAbortException
                objTrace.Exception(objException)
                ' A thread abort is rethrown unchanged.
                Throw

            Catch objException As Exception
                ' Other failures are logged and wrapped with the inner exception kept.
                objTrace.Exception(objException)


                Throw New ApplicationException("clsDbSalesProducts.GetDataRow: Error retrieving data from table ""SalesProducts"": " & objException.Message, objException)
            End Try
        End Using
    End Function

    ''' <summary> Return a clsDtSalesProducts object of all records in the table </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection) As clsDbSalesProducts.clsDtSalesProducts
        ' Returns every row of the table as a typed table. An empty table comes back with zero
        ' rows, not as Nothing.
        Using objTrace As New modPerformance.TraceObject()
            Try

                Dim strSQL As String = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"

                Using scmCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scmCommand.CommandTimeout = 60

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                        ' The table is not in a Using, unlike in the row readers, because it is
                        ' handed back to the caller, who then owns it.
                        Dim dtbSalesProducts As New clsDbSalesProducts.clsDtSalesProducts

                        sdaAdapter.Fill(dtbSalesProducts)

                        ' Returning from inside the Using blocks still disposes the adapter and
                        ' the command before the caller receives the table.
                        Return dtbSalesProducts
                    End Using
                End Using

            Catch objException As System.Threading.ThreadAbortException
                objTrace.Exception(objException)
                ' A thread abort is rethrown after logging.
                Throw

            Catch objException As Exception
                ' Other failures are logged and wrapped in ApplicationException.
                objTrace.Exception(objException)


                Throw New ApplicationException("clsDbSalesProducts.GetDataTable: Error retrieving data from table ""SalesProducts"": " & objException.Message, objException)
            End Try
        End Using
    End Function

    ''' <summary> Return a clsDtSalesProducts object of all records in the table sorted by a specific parameter </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection) As clsDbSalesProducts.clsDtSalesProducts
        Using objTrace As New modPerformance.TraceObject()
            Try

                ' Validation runs before the SQL text is built, so a rejected sort string never
                ' reaches the server. It fails with the "Invalid sort order" message, wrapped by
                ' the catch below.
                CheckSalesProductsOrderBy(strOrderBy)

                ' The ORDER BY text is appended as is, because SQL parameters can carry values but
                ' not column names; the check above restricts what can appear here. For example,
                ' "fldSaleProductPrice DESC" sorts the highest prices first.
                Dim strSQL As String = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts] ORDER BY " & strOrderBy

                Using scmCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scmCommand.CommandTimeout = 60

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                        Dim dtbSalesProducts As New clsDbSalesProducts.clsDtSalesProducts

                        sdaAdapter.Fill(dtbSalesProducts)

                        Return dtbSalesProducts
                    End Using
                End Using

            Catch objException As System.Threading.ThreadAbortException
                objTrace.Exception(objException)
                ' A thread abort is rethrown after logging.
                Throw

            Catch objException As Exception
                ' Other failures, including a rejected sort string, are logged and wrapped.
                objTrace.Exception(objException)


                Throw New ApplicationException("clsDbSalesProducts.GetDataTable: Error retrieving data from table ""SalesProducts"": " & objException.Message, objException)
            End Try
        End Using
    End Function

    ''' <summary> Return a clsDtSalesProducts object of all records in the table </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDbSalesProducts.clsDtSalesProducts
        ' Builds the same equality conditions as the filtered GetDataRow, but returns all matching
        ' rows instead of the first one.
        Using objTrace As New modPerformance.TraceObject()
            Try

                Dim strParams As New List(Of String)
                Dim strSQL As String = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"

                For Each spParamField As SqlClient.SqlParameter In aspParams
                    ' A name without '@' would yield an unbound column comparison, so it is
                    ' rejected here.
                    If Not spParamField.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParamField.ParameterName)

                    ' Each condition compares with '=', so string values do not get wildcard
                    ' matching in this overload.
                    strParams.Add("[" & spParamField.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParamField.ParameterName)
                Next

                If strParams.Count > 0 Then strSQL &= " WHERE " & String.Join(" AND ", strParams.ToArray())

                Using scmCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scmCommand.CommandTimeout = 60
                    ' Binds the values behind each placeholder built above.
                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                        Dim dtbSalesProducts As New clsDbSalesProducts.clsDtSalesProducts

                        ' If nothing matches, the returned table is empty.
                        sdaAdapter.Fill(dtbSalesProducts)

                        Return dtbSalesProducts
                    End Using
                End Using

            Catch objException As System.Threading.ThreadAbortException
                objTrace.Exception(objException)
                ' A thread abort is rethrown after logging.
                Throw

            Catch objException As Exception
                ' Other failures are logged and wrapped in ApplicationException.
                objTrace.Exception(objException)


                Throw New ApplicationException("clsDbSalesProducts.GetDataTable: Error retrieving data from table ""SalesProducts"": " & objException.Message, objException)
            End Try
        End Using
    End Function

    ''' <summary> Return a clsDtSalesProducts object of all records in the table sorted by a specific parameter </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDbSalesProducts.clsDtSalesProducts
        ' Builds the same equality WHERE as the filtered GetDataTable, then appends the caller's
        ' sort.
        Using objTrace As New modPerformance.TraceObject()
            Try

                Dim strParams As New List(Of String)
                Dim strSQL As String = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"

                For Each spParamField As SqlClient.SqlParameter In aspParams
                    ' The '@' check applies to every parameter before any SQL is sent.
                    If Not spParamField.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParamField.ParameterName)

                    strParams.Add("[" & spParamField.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParamField.ParameterName)
                Next

                ' For example, the parameter @fldSaleID = 7 with the sort "fldSaleProductID DESC"
                ' gives "... FROM [SalesProducts] WHERE [fldSaleID] = @fldSaleID ORDER BY
                ' fldSaleProductID DESC".
                If strParams.Count > 0 Then strSQL &= " WHERE " & String.Join(" AND ", strParams.ToArray())

                ' The sort text is validated before it is appended; an invalid value throws here,
                ' and the command is never created.
                CheckSalesProductsOrderBy(strOrderBy)

                ' SQL requires ORDER BY to follow WHERE, so the sort is appended last.
                strSQL &= " ORDER BY " & strOrderBy

                Using scmCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scmCommand.CommandTimeout = 60
                    ' Only the filter parameters are bound; the sort text is part of the SQL
                    ' string itself.
                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                        Dim dtbSalesProducts As New clsDbSalesProducts.clsDtSalesProducts

                        sdaAdapter.Fill(dtbSalesProducts)

                        Return dtbSalesProducts
                    End Using
                End Using

            Catch objException As System.Threading.ThreadAbortException
                objTrace.Exception(objException)
                ' A thread abort is rethrown after logging.
                Throw

            Catch objException As Exception
                ' Other failures, including a rejected sort string, are logged and wrapped.
                objTrace.Exception(objException)


                Throw New ApplicationException("clsDbSalesProducts.GetDataTable: Error retrieving data from table ""SalesProducts"": " & objException.Message, objException)
            End Try
        End Using
    End Function

    ''' <summary> Return a clsDtSalesProducts object of all records in the table </summary>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDbSalesProducts.clsDtSalesProducts
        ' The LIKE variant of GetDataTable: string values match by pattern, all other values by
        ' equality, and every matching row is returned.
        Using objTrace As New modPerformance.TraceObject()
            Try

                Dim strParams As New List(Of String)
                Dim strSQL As String = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"

                For Each spParamField As SqlClient.SqlParameter In aspParams
                    ' The parameter name must carry its '@', because the column name is derived
                    ' from it.
                    If Not spParamField.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParamField.ParameterName)

                    ' For example, "@fldSaleProductDescription" holding "%milk%" selects rows
                    ' whose description contains that text anywhere, while "@fldSaleID" holding 7
                    ' still compares with '='.
                    If TypeOf spParamField.Value Is System.String Then
                        strParams.Add("[" & spParamField.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParamField.ParameterName)
                    Else
                        strParams.Add("[" & spParamField.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParamField.ParameterName)
                    End If
                Next

                If strParams.Count > 0 Then strSQL &= " WHERE " & String.Join(" AND ", strParams.ToArray())

                Using scmCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scmCommand.CommandTimeout = 60
                    ' Binding supplies the value behind each LIKE or '=' placeholder.
                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                        Dim dtbSalesProducts As New clsDbSalesProducts.clsDtSalesProducts

                        ' Fill adds one typed row per match; no match leaves the table empty.
                        sdaAdapter.Fill(dtbSalesProducts)

                        Return dtbSalesProducts
                    End Using
                End Using

            Catch objException As System.Threading.ThreadAbortException
                objTrace.Exception(objException)
                ' A thread abort is rethrown after logging.
                Throw

            Catch objException As Exception
                ' Other failures are logged and wrapped in ApplicationException.
                objTrace.Exception(objException)


                Throw New ApplicationException("clsDbSalesProducts.GetDataTable: Error retrieving data from table ""SalesProducts"": " & objException.Message, objException)
            End Try
        End Using
    End Function

    ''' <summary> Allow only column names, each optionally followed by ASC or DESC, in an ORDER BY clause </summary>
    Private Shared Sub CheckSalesProductsOrderBy(ByVal strOrderBy As String)
        ' Accepts one or more comma-separated identifiers, each bare or in square brackets, and
        ' each optionally followed by ASC or DESC. For example, "fldSaleProductCode DESC,
        ' [fldSaleID]" matches. "dbo.fldSaleID", "fldSaleID + 1", "fldSaleID," and an empty string
        ' do not, because dots, operators, a dangling comma or a missing identifier fall outside
        ' the pattern. The ^ and $ anchors make the whole string match, not just a prefix.
        Dim strPattern As String = "^\s*(\[\w+\]|\w+)(\s+(ASC|DESC))?(\s*,\s*(\[\w+\]|\w+)(\s+(ASC|DESC))?)*\s*$"

        ' OrElse tests for Nothing first, because Regex.IsMatch throws on a null input; both cases
        ' end in the same exception. IgnoreCase lets "asc" or "Desc" pass. The pattern does not
        ' check that the named columns exist, so an unknown column passes here and fails only when
        ' the query runs.
        If strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, strPattern, RegexOptions.IgnoreCase) Then
            Throw New ApplicationException("Invalid sort order: " & strOrderBy)
        End If
    End Sub

#End Region

End Class
