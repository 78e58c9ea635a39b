' Reads rows of the SalesProducts table into a new clsDsSalesProducts typed dataset, with one
' shared function for each way of choosing rows: the whole table, rows matched by caller-supplied
' SqlParameters using = or LIKE, or rows matched by the fldSaleID and fldSaleProductID pair, each
' with an optional ORDER BY. Every function follows the same path. It checks any sort text against
' g_strOrderByListPattern, builds SELECT text over the same 29-column list, opens a fresh
' connection from g_strConnectionString, runs the command with a 60-second timeout and fills the
' "SalesProducts" table through a SqlDataAdapter. A TraceObject encloses each call, and every
' failure is passed to its Exception method. A ThreadAbortException is rethrown unchanged, and any
' other exception is wrapped in an ApplicationException that keeps the original as InnerException.
' No state is kept between calls, and each call creates and disposes its own connection, command
' and adapter.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbSalesProducts

#Region "Get"

    ''' <summary>
    ''' Gets the entire "SalesProducts" table.
    ''' </summary>
    ''' <returns>A clsDsSalesProducts object containing the entire "SalesProducts" table.</returns>
    Friend Shared Function GetDataSet() As clsDsSalesProducts

        ' The trace object is created before anything else and disposed at End Using on both the
        ' normal and the exception path, so it spans the whole call, including the return.
        Using objTrace As New modPerformance.TraceObject

            ' ds is assigned only inside the Try, and every catch path throws, so Return ds is
            ' reached only after Fill has run.
            Dim ds As clsDsSalesProducts

            Try

                Dim str As String
                ' All ten functions repeat this exact 29-column list, so a column added to or
                ' removed from the table has to change in every copy. Fill maps the result onto
                ' the typed table by these column names. With no WHERE clause, every row of the
                ' table is read in one query.
                str = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"

                ' A new connection is opened on every call, so the read takes part in no
                ' transaction the caller may hold on another connection.
                Using cn As SqlConnection = New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As SqlCommand = New SqlCommand(str, cn)
                        ' Sixty seconds, twice SqlCommand's 30-second default, limits how long the
                        ' query may run before SqlClient raises a timeout SqlException, which the
                        ' general handler below wraps.
                        cmd.CommandTimeout = 60
                        Using da As SqlDataAdapter = New SqlDataAdapter(cmd)
                            ds = New clsDsSalesProducts
                            ' The connection is already open, so Fill leaves it open instead of
                            ' opening and closing it itself. When no rows match, the dataset still
                            ' comes back with an empty "SalesProducts" table, not Nothing.
                            da.Fill(ds, "SalesProducts")
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                ' ThreadAbortException is caught ahead of the general handler so it is logged and
                ' then rethrown with Throw, keeping its type and stack instead of being wrapped
                ' below.
                objTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                ' Every other failure, including connection, timeout and SQL errors, reaches
                ' callers as an ApplicationException with the original as InnerException. Code
                ' that catches SqlException directly around this call will therefore not see it.
                Throw New ApplicationException("clsDbSalesProducts.GetDataSet: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)

            End Try

            ' Reached only when Fill succeeded.
            Return ds

        End Using

    End Function

    ''' <summary>
    ''' Gets the "SalesProducts" table sorted ORDER BY strOrderBy.
    ''' </summary>
    ''' <param name="strOrderBy">Name of column(s) to order by, specified as a string.</param>
    ''' <returns>A clsDsSalesProducts object containing the "SalesProducts" table sorted ORDER BY strOrderBy.</returns>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsSalesProducts

        Using objTrace As New modPerformance.TraceObject

            Dim ds As clsDsSalesProducts

            Try

                ' The pattern limits the sort text to word characters, whitespace, square
                ' brackets, commas and dots. For example, "[fldSaleID] DESC, fldSaleProductID"
                ' passes, while quotes, semicolons, dashes or parentheses raise
                ' ApplicationException. That exception is thrown inside the Try, so the handler
                ' below wraps it again and callers find it as the InnerException. Nothing or ""
                ' also passes.
                If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid sort expression: " & strOrderBy)

                Dim str As String
                ' When strOrderBy is Nothing or "", "(SELECT NULL)" keeps the ORDER BY clause
                ' valid, because SQL Server rejects an empty ORDER BY and a plain constant there;
                ' sorting by that subquery leaves row order undefined. For example,
                ' "fldSaleProductID DESC" gives "... FROM [SalesProducts] ORDER BY
                ' fldSaleProductID DESC". Sort text made only of spaces is not empty, so if it
                ' passes the check it is appended as is and the server rejects the statement.
                str = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cn As SqlConnection = New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As SqlCommand = New SqlCommand(str, cn)
                        cmd.CommandTimeout = 60
                        Using da As SqlDataAdapter = New SqlDataAdapter(cmd)
                            ds = New clsDsSalesProducts
                            ' Fill keeps the order the server returns as the row order in the
                            ' table, so the ORDER BY shows up in the order of the dataset's rows.
                            da.Fill(ds, "SalesProducts")
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                ' The message uses the same GetDataSet prefix as the unsorted overload, so the
                ' text alone does not say which overload failed; the InnerException stack trace
                ' does.
                Throw New ApplicationException("clsDbSalesProducts.GetDataSet: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)

            End Try

            Return ds

        End Using

    End Function

    ''' <summary>
    ''' Gets the "SalesProducts" table filtered by the specified parameters.
    ''' </summary>
    ''' <param name="aspParams">Array of SqlParameters used as "where" parameters. Should include leading '@'.</param>
    ''' <returns>A clsDsSalesProducts object containing the "SalesProducts" table filtered by the specified parameters.</returns>
    Friend Shared Function GetDataSet(ByVal ParamArray aspParams() As SqlParameter) As clsDsSalesProducts

        Using objTrace As New modPerformance.TraceObject

            Dim ds As clsDsSalesProducts

            Try

                Dim str As String
                ' Each parameter adds one condition and the conditions are joined with AND, so
                ' every parameter narrows the result. An empty array leaves this list empty and
                ' the query returns the whole table, as the parameterless overload does. Passing
                ' Nothing explicitly makes the For Each throw, and that exception arrives wrapped.
                Dim astrWhere As New List(Of String)
                For Each sp As SqlParameter In aspParams
                    ' The name check runs before anything touches the database and throws inside
                    ' the Try, so the caller receives it wrapped. A name such as "fldSaleID"
                    ' without "@" is rejected here instead of causing a SQL error.
                    If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    ' The column name is the parameter name with "@" trimmed from both ends, so
                    ' each parameter name must match a SalesProducts column exactly. For example,
                    ' "@fldSaleID" with value 42 becomes "[fldSaleID] = @fldSaleID", and 42 stays
                    ' in the parameter, not in the SQL text. A value of DBNull.Value gives "=
                    ' NULL", which matches no row under SQL Server's default null handling.
                    astrWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"}) & "] = " & sp.ParameterName)
                Next
                str = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"
                ' With the two parameters "@fldSaleID" and "@PosKitID", the text ends "WHERE
                ' [fldSaleID] = @fldSaleID AND [PosKitID] = @PosKitID".
                If astrWhere.Count > 0 Then str = str & " WHERE " & Join(astrWhere.ToArray, " AND ")

                Using cn As SqlConnection = New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As SqlCommand = New SqlCommand(str, cn)
                        cmd.CommandTimeout = 60
                        ' AddRange attaches the caller's own SqlParameter objects to this command,
                        ' and nothing here detaches them afterwards. A SqlParameter can belong to
                        ' only one SqlParameterCollection, so passing the same instances to a
                        ' second call fails with an ArgumentException that arrives wrapped. Build
                        ' new parameters for each call.
                        cmd.Parameters.AddRange(aspParams)
                        Using da As SqlDataAdapter = New SqlDataAdapter(cmd)
                            ds = New clsDsSalesProducts
                            da.Fill(ds, "SalesProducts")
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                ' Parameter-name errors from the loop above, SQL errors about unknown column names
                ' and type conversion errors on the server all reach the caller in this same
                ' wrapper.
                Throw New ApplicationException("clsDbSalesProducts.GetDataSet: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)

            End Try

            Return ds

        End Using

    End Function

    ''' <summary>
    ''' Gets the "SalesProducts" table filtered by the specified parameters, sorted ORDER BY strOrderBy.
    ''' </summary>
    ''' <param name="strOrderBy">Name of column(s) to order by, specified as a string.</param>
    ''' <param name="aspParams">Array of SqlParameters used as "where" parameters. Should include leading '@'.</param>
    ''' <returns>A clsDsSalesProducts object containing the "SalesProducts" table filtered by the specified parameters, sorted ORDER BY strOrderBy.</returns>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsSalesProducts

        Using objTrace As New modPerformance.TraceObject

            Dim ds As clsDsSalesProducts

            Try

                ' This is the same sort check as the single-argument GetDataSetSort. It runs
                ' before the WHERE list is built, so a bad sort text fails before any parameter
                ' name is examined.
                If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid sort expression: " & strOrderBy)

                Dim str As String
                Dim astrWhere As New List(Of String)
                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    ' Builds the same "[column] = @name" equality conditions as the unsorted
                    ' parameter overload.
                    astrWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"}) & "] = " & sp.ParameterName)
                Next
                str = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"
                If astrWhere.Count > 0 Then str = str & " WHERE " & Join(astrWhere.ToArray, " AND ")
                ' ORDER BY follows WHERE, as SQL requires, and falls back to "(SELECT NULL)" when
                ' the sort is empty or missing. For example, strOrderBy "fldSaleProductID" with
                ' one parameter "@fldSaleID" gives "... WHERE [fldSaleID] = @fldSaleID ORDER BY
                ' fldSaleProductID".
                str = str & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cn As SqlConnection = New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As SqlCommand = New SqlCommand(str, cn)
                        cmd.CommandTimeout = 60
                        ' The same rule applies here: these SqlParameter instances stay attached
                        ' to this command, so they cannot be passed to another call.
                        cmd.Parameters.AddRange(aspParams)
                        Using da As SqlDataAdapter = New SqlDataAdapter(cmd)
                            ds = New clsDsSalesProducts
                            da.Fill(ds, "SalesProducts")
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                ' A failed sort check, a bad parameter name and a SQL error all arrive in this
                ' wrapper with the GetDataSet prefix.
                Throw New ApplicationException("clsDbSalesProducts.GetDataSet: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)

            End Try

            Return ds

        End Using

    End Function

    ''' <summary>
    ''' Gets the "SalesProducts" table filtered by the specified parameters. Any string parameters use the SQL "LIKE" operator instead of "=".
    ''' </summary>
    ''' <param name="aspParams">Array of SqlParameters used as "where" parameters. Should include leading '@'.</param>
    ''' <returns>A clsDsSalesProducts object containing the "SalesProducts" table filtered by the specified parameters.</returns>
    Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsSalesProducts

        Using objTrace As New modPerformance.TraceObject

            Dim ds As clsDsSalesProducts

            Try

                Dim str As String
                Dim astrWhere As New List(Of String)
                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    ' The operator depends on the runtime type of Value. A String gets LIKE;
                    ' anything else, including numbers, dates, Nothing, DBNull and SqlString, gets
                    ' =. The caller supplies any wildcards: Value "AB%" on "@fldSaleProductCode"
                    ' gives "[fldSaleProductCode] LIKE @fldSaleProductCode" and matches codes
                    ' beginning with AB, while "AB" with no wildcard matches much as equality
                    ' would.
                    If TypeOf sp.Value Is String Then
                        astrWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"}) & "] LIKE " & sp.ParameterName)
                    Else
                        astrWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"}) & "] = " & sp.ParameterName)
                    End If
                Next
                str = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"
                ' As in the equality overloads, an empty parameter list leaves out WHERE and
                ' returns the whole table.
                If astrWhere.Count > 0 Then str = str & " WHERE " & Join(astrWhere.ToArray, " AND ")

                Using cn As SqlConnection = New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As SqlCommand = New SqlCommand(str, cn)
                        cmd.CommandTimeout = 60
                        ' The caller's parameters are attached to this command as they are, so
                        ' each call needs fresh instances.
                        cmd.Parameters.AddRange(aspParams)
                        Using da As SqlDataAdapter = New SqlDataAdapter(cmd)
                            ds = New clsDsSalesProducts
                            da.Fill(ds, "SalesProducts")
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesProducts.GetDataSet: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)

            End Try

            Return ds

        End Using

    End Function

    ''' <summary>
    ''' Gets the "SalesProducts" table filtered by the specified parameters, sorted ORDER BY strOrderBy. Any string parameters use the SQL "LIKE" operator instead of "=".
    ''' </summary>
    ''' <param name="strOrderBy">Name of column(s) to order by, specified as a string.</param>
    ''' <param name="aspParams">Array of SqlParameters used as "where" parameters. Should include leading '@'.</param>
    ''' <returns>A clsDsSalesProducts object containing the "SalesProducts" table filtered by the specified parameters, sorted ORDER BY strOrderBy.</returns>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsSalesProducts

        Using objTrace As New modPerformance.TraceObject

            Dim ds As clsDsSalesProducts

            Try

                ' The sort text is checked before the LIKE conditions are built. Nothing skips the
                ' check, and "" is replaced by "(SELECT NULL)" below.
                If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid sort expression: " & strOrderBy)

                Dim str As String
                Dim astrWhere As New List(Of String)
                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    ' Same choice as GetDataSetLike: only a String value gets LIKE, and every
                    ' other value, including Nothing and DBNull, gets =.
                    If TypeOf sp.Value Is String Then
                        astrWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"}) & "] LIKE " & sp.ParameterName)
                    Else
                        astrWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"}) & "] = " & sp.ParameterName)
                    End If
                Next
                str = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"
                If astrWhere.Count > 0 Then str = str & " WHERE " & Join(astrWhere.ToArray, " AND ")
                ' For example, strOrderBy "fldSaleProductCode" with "@fldSaleProductCode" = "AB%"
                ' gives "... WHERE [fldSaleProductCode] LIKE @fldSaleProductCode ORDER BY
                ' fldSaleProductCode".
                str = str & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cn As SqlConnection = New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As SqlCommand = New SqlCommand(str, cn)
                        cmd.CommandTimeout = 60
                        ' These parameter instances stay attached after the call, so reusing them
                        ' in another call fails.
                        cmd.Parameters.AddRange(aspParams)
                        Using da As SqlDataAdapter = New SqlDataAdapter(cmd)
                            ds = New clsDsSalesProducts
                            da.Fill(ds, "SalesProducts")
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesProducts.GetDataSet: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)

            End Try

            Return ds

        End Using

    End Function

    ''' <summary>
    ''' Get the "SalesProducts" table filtered by the primary key(s).
    ''' </summary>
    ''' <returns>A clsDsSalesProducts object containing the "SalesProducts" table filtered by the primary key(s).</returns>
    Friend Shared Function GetDataSet(ByVal lngfldSaleID As Int64, ByVal intfldSaleProductID As Int32) As clsDsSalesProducts

        Using objTrace As New modPerformance.TraceObject

            Dim ds As clsDsSalesProducts

            Try

                Dim str As String
                ' The two key values go in as fixed named parameters and never as SQL text. If, as
                ' the summary says, the pair is the primary key, the table holds at most one row,
                ' and it is empty rather than Nothing when no row matches.
                str = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts] WHERE [fldSaleID] = @fldSaleID AND [fldSaleProductID] = @fldSaleProductID"

                Using cn As SqlConnection = New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As SqlCommand = New SqlCommand(str, cn)
                        cmd.CommandTimeout = 60
                        ' AddWithValue takes the SQL type from the .NET type, so the Int64 is sent
                        ' as bigint and the Int32 as int.
                        cmd.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                        cmd.Parameters.AddWithValue("@fldSaleProductID", intfldSaleProductID)
                        Using da As SqlDataAdapter = New SqlDataAdapter(cmd)
                            ds = New clsDsSalesProducts
                            da.Fill(ds, "SalesProducts")
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesProducts.GetDataSet: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)

            End Try

            Return ds

        End Using

    End Function

    ''' <summary>
    ''' Get the "SalesProducts" table filtered by the primary key(s) sorted ORDER BY strOrderBy.
    ''' </summary>
    ''' <param name="strOrderBy">Name of column(s) to order by, specified as a string.</param>
    ''' <returns>A clsDsSalesProducts object containing the "SalesProducts" table filtered by the primary key(s) sorted ORDER BY strOrderBy.</returns>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal lngfldSaleID As Int64, ByVal intfldSaleProductID As Int32) As clsDsSalesProducts

        Using objTrace As New modPerformance.TraceObject

            Dim ds As clsDsSalesProducts

            Try

                ' The sort text is checked even though the key filter narrows the result, so a bad
                ' expression still fails and arrives wrapped.
                If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid sort expression: " & strOrderBy)

                Dim str As String
                ' ORDER BY is appended after the key filter. When the key pair matches a single
                ' row, sorting changes nothing, but the same fallback to "(SELECT NULL)" applies.
                str = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts] WHERE [fldSaleID] = @fldSaleID AND [fldSaleProductID] = @fldSaleProductID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cn As SqlConnection = New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As SqlCommand = New SqlCommand(str, cn)
                        cmd.CommandTimeout = 60
                        ' The parameter names here must match the @fldSaleID and @fldSaleProductID
                        ' placeholders in the text above, or the server reports an undeclared
                        ' variable.
                        cmd.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                        cmd.Parameters.AddWithValue("@fldSaleProductID", intfldSaleProductID)
                        Using da As SqlDataAdapter = New SqlDataAdapter(cmd)
                            ds = New clsDsSalesProducts
                            da.Fill(ds, "SalesProducts")
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesProducts.GetDataSet: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)

            End Try

            Return ds

        End Using

    End Function

    ''' <summary>
    ''' Gets a record from the "SalesProducts" table using the specified parameters.
    ''' </summary>
    ''' <param name="lngfldSaleID">Value of primary key column [fldSaleID].</param>
    ''' <param name="intfldSaleProductID">Value of primary key column [fldSaleProductID].</param>
    ''' <returns>A clsDsSalesProducts object containing the attributes of the record</returns>
    Friend Shared Function GetRecord(ByVal lngfldSaleID As Int64, ByVal intfldSaleProductID As Int32) As clsDsSalesProducts

        Using objTrace As New modPerformance.TraceObject

            Dim ds As clsDsSalesProducts

            Try

                Dim str As String
                ' This is the same statement and the same two parameters as the key-filtered
                ' GetDataSet; only the error-message prefix differs. Callers read the record from
                ' the first row of the "SalesProducts" table and have to handle the case where it
                ' has no rows.
                str = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts] WHERE [fldSaleID] = @fldSaleID AND [fldSaleProductID] = @fldSaleProductID"

                Using cn As SqlConnection = New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As SqlCommand = New SqlCommand(str, cn)
                        cmd.CommandTimeout = 60
                        ' Int64 is sent as bigint and Int32 as int, as in the other key-filtered
                        ' functions.
                        cmd.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                        cmd.Parameters.AddWithValue("@fldSaleProductID", intfldSaleProductID)
                        Using da As SqlDataAdapter = New SqlDataAdapter(cmd)
                            ds = New clsDsSalesProducts
                            da.Fill(ds, "SalesProducts")
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                ' The GetRecord prefix lets logs tell this method's failures apart from the
                ' GetDataSet overloads.
                Throw New ApplicationException("clsDbSalesProducts.GetRecord: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)

            End Try

            Return ds

        End Using

    End Function

    ''' <summary>
    ''' Gets a record from the "SalesProducts" table using the specified parameters.
    ''' </summary>
    ''' <param name="aspParams">Array of SqlParameters used as "where" parameters. Should include leading '@'.</param>
    ''' <returns>A clsDsSalesProducts object containing the attributes of the record</returns>
    Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlParameter) As clsDsSalesProducts

        Using objTrace As New modPerformance.TraceObject

            Dim ds As clsDsSalesProducts

            Try

                Dim str As String
                ' Despite the name, nothing here limits the result to one row. The parameters
                ' build the same equality WHERE clause as GetDataSet, a partial key can match
                ' several rows, and an empty parameter list reads the whole table.
                Dim astrWhere As New List(Of String)
                For Each sp As SqlParameter In aspParams
                    ' A name without a leading "@" stops the call here, before any connection is
                    ' opened.
                    If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    astrWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"}) & "] = " & sp.ParameterName)
                Next
                str = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"
                If astrWhere.Count > 0 Then str = str & " WHERE " & Join(astrWhere.ToArray, " AND ")

                Using cn As SqlConnection = New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As SqlCommand = New SqlCommand(str, cn)
                        cmd.CommandTimeout = 60
                        ' The caller's SqlParameter objects are attached to this command and stay
                        ' there, so each call needs its own instances.
                        cmd.Parameters.AddRange(aspParams)
                        Using da As SqlDataAdapter = New SqlDataAdapter(cmd)
                            ds = New clsDsSalesProducts
                            da.Fill(ds, "SalesProducts")
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                ' Failures from the name check, the connection or the query all arrive wrapped
                ' with the GetRecord prefix and the original as InnerException.
                Throw New ApplicationException("clsDbSalesProducts.GetRecord: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)

            End Try

            Return ds

        End Using

    End Function

#End Region

End Class
