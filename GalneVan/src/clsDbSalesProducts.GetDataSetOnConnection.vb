' Reads rows of the SalesProducts table through a caller-supplied SqlConnection and returns them
' either as a typed clsDtSalesProducts table or inside a typed clsDsSalesProducts data set. Every
' function issues one SELECT of the same fixed column list and then narrows it in one of three
' ways: no filter, an equality match on fldSaleID and fldSaleProductID, or a WHERE clause built
' from the caller's SqlParameter objects, where each parameter name minus its '@' is taken as the
' column name. The Sort variants append a caller-given ORDER BY list after any filter, and the
' Like variants compare String values with LIKE instead of =. All functions share the same shape:
' a trace object wraps a Try block, the command times out after 60 seconds, a SqlDataAdapter fills
' the result, and failures other than thread aborts are rethrown wrapped in an
' ApplicationException.
Imports System.Threading
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbSalesProducts

#Region " GetDataTable Functions "

    ''' <summary>
    ''' Returns a data table with all records matching the supplied parameters in the specified sort order, using LIKE for string values
    ''' </summary>
    ''' <param name="strOrderBy">A string containing the selected fields to be order by</param>
    ''' <param name="scConnection">A valid SqlClient.SqlConnection to the database</param>
    ''' <param name="aspParams">Array of SqlClient.SqlParameter</param>
    ''' <returns>DataTable with the query result</returns>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtSalesProducts
        ' The trace object lives for the whole call. The Using disposes it on every exit path,
        ' including the Return from inside the nested Using blocks and any rethrown exception, and
        ' both Catch blocks hand it the exception before rethrowing.
        Using pt As New modPerformance.TraceObject
            Try

                ' Holds one condition per supplied parameter. The conditions are later joined with
                ' AND, so a row must satisfy all of them to be returned.
                Dim aryQueryFilter As New List(Of String)()

                Dim strQuery As String

                ' The columns are listed explicitly, so the result always has these columns in
                ' this order whatever else the table holds. The adapter matches them by name to
                ' the typed table's columns. A change to this list has to be repeated in every
                ' other function in this file, since each one carries its own copy.
                strQuery = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], " & _
                           "[fldSaleProductWeight], [fldSaleProductPrice], " & _
                           "[fldSaleProductQuantity], " & _
                           "[fldSaleProductDescription], [fldSaleProductTax], " & _
                           "[fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], " & _
                           "[fldSaleProductManualWeight], [fldSaleProductManualPrice], " & _
                           "[fldSaleProductWeightBased], [fldSaleProductCostPrice], " & _
                           "[GiftCardID], [ScannedBarcode], [IsWeightCalculated], " & _
                           "[ParentSaleProductID], [PosKitItemID], [PosKitID], " & _
                           "[Notes], [IsSpecial], " & _
                           "[PriceBreakPricePerUnitIncTax], " & _
                           "[PriceBreakTaxPerItem], " & _
                           "[Taxable], [ProductPLU], [Printed], " & _
                           "[GiftCardCode], " & _
                           "[IsPriceBreak] " & _
                           "FROM [SalesProducts]"


                ' With no parameters the ParamArray is an empty array. The loop then does nothing
                ' and no WHERE clause is added, so every row of the table comes back in the
                ' requested order.
                For Each objParam As SqlParameter In aspParams

                    ' The name is used twice: as the placeholder in the SQL text and, with the '@'
                    ' removed, as the column name. It must therefore be '@' followed by the exact
                    ' column name. This exception is raised inside the Try, so it reaches the
                    ' caller wrapped by the generic Catch below.
                    If Not objParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
                    End If

                    ' Only a value whose runtime type is String gets LIKE. Numbers, dates,
                    ' booleans, DBNull.Value and Nothing all fall through to an equality test. Any
                    ' % or _ wildcards must already be in the caller's value, because none are
                    ' added here.
                    If TypeOf objParam.Value Is String Then
                        ' Trim removes '@' from both ends of the name. For example, a parameter
                        ' '@Notes' holding "%box%" yields the condition [Notes] LIKE @Notes, and
                        ' the value itself stays a bound parameter rather than text in the query.
                        aryQueryFilter.Add(String.Format("[{0}] LIKE {1}", objParam.ParameterName.Trim("@"c), objParam.ParameterName))
                    Else
                        ' For example, '@fldSaleID' holding the Long 42 yields [fldSaleID] =
                        ' @fldSaleID.
                        aryQueryFilter.Add(String.Format("[{0}] = {1}", objParam.ParameterName.Trim("@"c), objParam.ParameterName))
                    End If

                Next

                ' The keyword WHERE is written only when at least one condition exists. Two
                ' parameters produce, for example, WHERE [fldSaleID] = @fldSaleID AND [Notes] LIKE
                ' @Notes.
                If aryQueryFilter.Count > 0 Then
                    strQuery &= " WHERE " & String.Join(" AND ", aryQueryFilter.ToArray())
                End If

                ' strOrderBy is placed into the SQL text as given, and it has to come after the
                ' WHERE clause. It must be a column list without the ORDER BY keywords, for
                ' example "[fldSaleID], [fldSaleProductID] DESC".
                strQuery &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' The command runs on the connection exactly as the caller passed it. The
                ' adapter's Fill opens the connection if it is closed and closes it again
                ' afterwards, but leaves an already open connection open.
                Using cmdSelect As New SqlCommand(strQuery, scConnection)
                    ' CommandTimeout is in seconds. A query still running after 60 seconds ends in
                    ' a SqlException, which the generic Catch then wraps.
                    cmdSelect.CommandTimeout = 60

                    ' The caller's own parameter objects are attached to this command. Each
                    ' placeholder written into the WHERE clause therefore finds its value under
                    ' the same name.
                    cmdSelect.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(cmdSelect)
                        Dim dtResult As New clsDtSalesProducts

                        ' Fill adds one typed row for each row the query returns. An empty result
                        ' leaves the table empty; the function still returns a table, not Nothing.
                        daAdapter.Fill(dtResult)

                        ' Returning from inside the Using blocks still disposes the adapter and
                        ' the command. The filled table is disconnected from both and stays usable
                        ' after they are gone.
                        Return dtResult
                    End Using

                End Using

            Catch tae As ThreadAbortException
                ' This Catch must stay ahead of the generic one, or a thread abort would be
                ' wrapped like an ordinary error. The bare Throw rethrows the same exception with
                ' its stack trace intact.
                pt.Exception(tae)
                Throw

            Catch ex As Exception
                pt.Exception(ex)

                ' The original exception is kept as InnerException and its message is appended.
                ' The caller therefore sees both the table name and the underlying cause.
                Throw New ApplicationException("clsDbSalesProducts.GetDataTable: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a data table containing the records by Primary Key
    ''' </summary>
    ''' <param name="scConnection">A valid SqlConnection to the database</param>
    ''' <param name="lngfldSaleID">Value for parameter 1</param>
    ''' <param name="intfldSaleProductID">Value for parameter 2</param>
    ''' <returns>DataTable structure</returns>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal lngfldSaleID As Long, ByVal intfldSaleProductID As Integer) As clsDtSalesProducts
        ' Fetches the rows whose fldSaleID and fldSaleProductID both equal the given values. No
        ' ORDER BY is written, so the row order is left to the server.
        Using pt As New modPerformance.TraceObject
            Try
                Dim strSelectQuery As String

                ' Both key columns are always compared with =. No name checking or LIKE handling
                ' is needed here, and the query text is identical on every call; only the two
                ' bound values change.
                strSelectQuery = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], " & _
                                        "[fldSaleProductWeight], [fldSaleProductPrice], " & _
                                        "[fldSaleProductQuantity], [fldSaleProductDescription], " & _
                                        "[fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], " & _
                                        "[fldSaleProductManualWeight], [fldSaleProductManualPrice], " & _
                                        "[fldSaleProductWeightBased], [fldSaleProductCostPrice], " & _
                                        "[GiftCardID], [ScannedBarcode], [IsWeightCalculated], " & _
                                        "[ParentSaleProductID], [PosKitItemID], [PosKitID], " & _
                                        "[Notes], [IsSpecial], " & _
                                        "[PriceBreakPricePerUnitIncTax], " & _
                                        "[PriceBreakTaxPerItem], " & _
                                        "[Taxable], [ProductPLU], [Printed], " & _
                                        "[GiftCardCode], " & _
                                        "[IsPriceBreak] " & _
                                        "FROM [SalesProducts] " & _
                                        "WHERE [fldSaleID] = @fldSaleID AND [fldSaleProductID] = @fldSaleProductID"

                Using cmdSelect As New SqlCommand(strSelectQuery, scConnection)
                    cmdSelect.CommandTimeout = 60

                    ' AddWithValue infers the SQL type from the .NET type, so the Long becomes a
                    ' bigint parameter and the Integer an int parameter. The names given here must
                    ' match the placeholders in the WHERE clause above.
                    cmdSelect.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                    cmdSelect.Parameters.AddWithValue("@fldSaleProductID", intfldSaleProductID)

                    Using daAdapter As New SqlDataAdapter(cmdSelect)
                        Dim dtData As New clsDtSalesProducts

                        ' If no row has this pair of values, the table comes back empty. The code
                        ' does not check how many rows were found.
                        daAdapter.Fill(dtData)

                        Return dtData
                    End Using
                End Using

            Catch tae As ThreadAbortException
                ' As in every function in this file, the abort is reported to the trace object and
                ' then passes on unchanged.
                pt.Exception(tae)
                Throw

            Catch ex As Exception
                pt.Exception(ex)

                ' The table-returning functions all use this same message prefix. The
                ' InnerException is what distinguishes one failure from another.
                Throw New ApplicationException("clsDbSalesProducts.GetDataTable: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a data table containing the records by Primary Key in a specified sort order
    ''' </summary>
    ''' <param name="strOrderBy">A String containing the sort order</param>
    ''' <param name="scConnection">A valid SqlConnection to the database</param>
    ''' <param name="lngfldSaleID">Value for parameter 1</param>
    ''' <param name="intfldSaleProductID">Value for parameter 2</param>
    ''' <returns>DataTable structure</returns>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal lngfldSaleID As Long, ByVal intfldSaleProductID As Integer) As clsDtSalesProducts
        ' Performs the same key lookup as GetDataTable, with a caller-given sort appended after
        ' the WHERE clause.
        Using pt As New modPerformance.TraceObject
            Try
                Dim strSelectQuery As String

                ' An empty or Nothing strOrderBy becomes ORDER BY (SELECT NULL), which SQL Server
                ' accepts as a valid clause that imposes no particular order. A non-empty value is
                ' inserted verbatim, so "[fldSaleProductID] DESC" yields ...AND [fldSaleProductID]
                ' = @fldSaleProductID ORDER BY [fldSaleProductID] DESC.
                strSelectQuery = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], " & _
                                        "[fldSaleProductWeight], [fldSaleProductPrice], " & _
                                        "[fldSaleProductQuantity], [fldSaleProductDescription], " & _
                                        "[fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], " & _
                                        "[fldSaleProductManualWeight], [fldSaleProductManualPrice], " & _
                                        "[fldSaleProductWeightBased], [fldSaleProductCostPrice], " & _
                                        "[GiftCardID], [ScannedBarcode], [IsWeightCalculated], " & _
                                        "[ParentSaleProductID], [PosKitItemID], [PosKitID], " & _
                                        "[Notes], [IsSpecial], " & _
                                        "[PriceBreakPricePerUnitIncTax], " & _
                                        "[PriceBreakTaxPerItem], " & _
                                        "[Taxable], [ProductPLU], [Printed], " & _
                                        "[GiftCardCode], " & _
                                        "[IsPriceBreak] " & _
                                        "FROM [SalesProducts] " & _
                                        "WHERE [fldSaleID] = @fldSaleID AND [fldSaleProductID] = @fldSaleProductID " & _
                                        "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdSelect As New SqlCommand(strSelectQuery, scConnection)
                    cmdSelect.CommandTimeout = 60

                    ' These two values are bound as parameters. The sort, by contrast, is already
                    ' part of the command text built above.
                    cmdSelect.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                    cmdSelect.Parameters.AddWithValue("@fldSaleProductID", intfldSaleProductID)

                    Using daAdapter As New SqlDataAdapter(cmdSelect)
                        Dim dtData As New clsDtSalesProducts

                        ' A table filtered on both key columns is usually empty or small, but the
                        ' code does not limit the number of rows.
                        daAdapter.Fill(dtData)

                        Return dtData
                    End Using
                End Using

            Catch tae As ThreadAbortException
                pt.Exception(tae)
                Throw

            Catch ex As Exception
                pt.Exception(ex)

                Throw New ApplicationException("clsDbSalesProducts.GetDataTable: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region

#Region " GetDataSet Functions "

    ''' <summary>
    ''' Returns a DataSet populated with all records of the table
    ''' </summary>
    ''' <param name="scConnection">A valid SqlConnection to the database</param>
    ''' <returns>DataSet populated with matching records</returns>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection) As clsDsSalesProducts
        ' Returns the whole table with no WHERE clause and no ORDER BY. The row order is whatever
        ' the server produces.
        Using pt As New modPerformance.TraceObject
            Try
                Dim strQuery As String

                strQuery = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], " & _
                           "[fldSaleProductWeight], [fldSaleProductPrice], " & _
                           "[fldSaleProductQuantity], " & _
                           "[fldSaleProductDescription], [fldSaleProductTax], " & _
                           "[fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], " & _
                           "[fldSaleProductManualWeight], [fldSaleProductManualPrice], " & _
                           "[fldSaleProductWeightBased], [fldSaleProductCostPrice], " & _
                           "[GiftCardID], [ScannedBarcode], [IsWeightCalculated], " & _
                           "[ParentSaleProductID], [PosKitItemID], [PosKitID], " & _
                           "[Notes], [IsSpecial], " & _
                           "[PriceBreakPricePerUnitIncTax], " & _
                           "[PriceBreakTaxPerItem], " & _
                           "[Taxable], [ProductPLU], [Printed], " & _
                           "[GiftCardCode], " & _
                           "[IsPriceBreak] " & _
                           "FROM [SalesProducts]"

                ' No parameters are added because the query text has no placeholders.
                Using cmdSelect As New SqlCommand(strQuery, scConnection)
                    cmdSelect.CommandTimeout = 60

                    Using daAdapter As New SqlDataAdapter(cmdSelect)
                        Dim dsResult As New clsDsSalesProducts

                        ' Filling by name puts the rows into the data set's table called
                        ' SalesProducts. If clsDsSalesProducts defines a table by that name, its
                        ' typed columns are used; otherwise Fill creates one.
                        daAdapter.Fill(dsResult, "SalesProducts")

                        Return dsResult
                    End Using
                End Using

            Catch tae As ThreadAbortException
                pt.Exception(tae)
                Throw

            Catch ex As Exception
                pt.Exception(ex)

                ' Data-set functions share this message prefix, just as the table-returning ones
                ' share theirs.
                Throw New ApplicationException("clsDbSalesProducts.GetDataSet: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a DataSet populated with all records of the table in the specified sort order
    ''' </summary>
    ''' <param name="strOrderBy">A string containing the Order By clause, excluding the Order By itself</param>
    ''' <param name="scConnection">A valid SqlConnection to the database</param>
    ''' <returns>DataSet populated with matching records</returns>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDsSalesProducts
        ' Covers the whole table like GetDataSet, but with the caller's sort. With an empty
        ' strOrderBy the result matches GetDataSet except for the harmless ORDER BY (SELECT NULL).
        Using pt As New modPerformance.TraceObject
            Try
                Dim strQuery As String

                ' The sort text is appended when the string is built. For example, "[fldSaleID],
                ' [fldSaleProductID]" yields ...FROM [SalesProducts] ORDER BY [fldSaleID],
                ' [fldSaleProductID].
                strQuery = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], " & _
                           "[fldSaleProductWeight], [fldSaleProductPrice], " & _
                           "[fldSaleProductQuantity], " & _
                           "[fldSaleProductDescription], [fldSaleProductTax], " & _
                           "[fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], " & _
                           "[fldSaleProductManualWeight], [fldSaleProductManualPrice], " & _
                           "[fldSaleProductWeightBased], [fldSaleProductCostPrice], " & _
                           "[GiftCardID], [ScannedBarcode], [IsWeightCalculated], " & _
                           "[ParentSaleProductID], [PosKitItemID], [PosKitID], " & _
                           "[Notes], [IsSpecial], " & _
                           "[PriceBreakPricePerUnitIncTax], " & _
                           "[PriceBreakTaxPerItem], " & _
                           "[Taxable], [ProductPLU], [Printed], " & _
                           "[GiftCardCode], " & _
                           "[IsPriceBreak] " & _
                           "FROM [SalesProducts]" & _
                           " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdSelect As New SqlCommand(strQuery, scConnection)
                    cmdSelect.CommandTimeout = 60

                    Using daAdapter As New SqlDataAdapter(cmdSelect)
                        Dim dsResult As New clsDsSalesProducts

                        ' The rows land in the SalesProducts table of the typed data set, in the
                        ' order the ORDER BY produced.
                        daAdapter.Fill(dsResult, "SalesProducts")

                        Return dsResult
                    End Using
                End Using

            Catch tae As ThreadAbortException
                pt.Exception(tae)
                Throw

            Catch ex As Exception
                pt.Exception(ex)

                Throw New ApplicationException("clsDbSalesProducts.GetDataSet: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a DataSet populated with the filtered records. If no parameter array is specified, the entire table will be returned
    ''' </summary>
    ''' <param name="scConnection">A valid SqlConnection to the database</param>
    ''' <param name="aspParams">Array of SqlClient.SqlParameter</param>
    ''' <returns>DataSet populated with matching records</returns>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsSalesProducts
        ' Unlike the Like variants, this function compares every parameter with =, strings
        ' included. A value such as "%box%" is therefore matched literally rather than as a
        ' pattern. A call with only a connection binds to the overload without a ParamArray, which
        ' builds the same unfiltered query.
        Using pt As New modPerformance.TraceObject
            Try
                Dim strQuery As String


                Dim aryQueryFilter As New List(Of String)()

                strQuery = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], " & _
                           "[fldSaleProductWeight], [fldSaleProductPrice], " & _
                           "[fldSaleProductQuantity], " & _
                           "[fldSaleProductDescription], [fldSaleProductTax], " & _
                           "[fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], " & _
                           "[fldSaleProductManualWeight], [fldSaleProductManualPrice], " & _
                           "[fldSaleProductWeightBased], [fldSaleProductCostPrice], " & _
                           "[GiftCardID], [ScannedBarcode], [IsWeightCalculated], " & _
                           "[ParentSaleProductID], [PosKitItemID], [PosKitID], " & _
                           "[Notes], [IsSpecial], " & _
                           "[PriceBreakPricePerUnitIncTax], " & _
                           "[PriceBreakTaxPerItem], " & _
                           "[Taxable], [ProductPLU], [Printed], " & _
                           "[GiftCardCode], " & _
                           "[IsPriceBreak] " & _
                           "FROM [SalesProducts]"


                ' An empty ParamArray skips this loop and leaves the query unfiltered, returning
                ' the whole table.
                For Each objParam As SqlParameter In aspParams

                    ' A name without '@' is rejected before any SQL is sent. The resulting
                    ' exception is then wrapped by the generic Catch.
                    If Not objParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
                    End If

                    ' For example, '@PosKitID' holding the Integer 7 yields [PosKitID] =
                    ' @PosKitID.
                    aryQueryFilter.Add(String.Format("[{0}] = {1}", objParam.ParameterName.Trim("@"c), objParam.ParameterName))

                Next

                If aryQueryFilter.Count > 0 Then
                    strQuery &= " WHERE " & String.Join(" AND ", aryQueryFilter.ToArray())
                End If

                Using cmdSelect As New SqlCommand(strQuery, scConnection)
                    cmdSelect.CommandTimeout = 60

                    ' The placeholders in the WHERE clause take their values from these same
                    ' parameter objects, matched by name.
                    cmdSelect.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(cmdSelect)
                        Dim dsResult As New clsDsSalesProducts

                        ' Every matching row goes into the SalesProducts table of the new data
                        ' set. No rows means an empty table, not Nothing.
                        daAdapter.Fill(dsResult, "SalesProducts")

                        Return dsResult
                    End Using
                End Using

            Catch tae As ThreadAbortException
                pt.Exception(tae)
                Throw

            Catch ex As Exception
                pt.Exception(ex)

                Throw New ApplicationException("clsDbSalesProducts.GetDataSet: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a DataSet populated with the filtered records in the specified sort order. If no parameter array is specified, the entire *table* will be returned
    ''' </summary>
    ''' <param name="strOrderBy">A string containing the Order By clause, excluding the Order By itself</param>
    ''' <param name="scConnection">A valid SqlConnection to the database</param>
    ''' <param name="aspParams">Array of SqlClient.SqlParameter</param>
    ''' <returns>DataSet populated with matching records</returns>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsSalesProducts
        ' Combines the equality-only filter of the ParamArray GetDataSet with the caller's sort.
        Using pt As New modPerformance.TraceObject
            Try
                Dim strQuery As String


                Dim aryQueryFilter As New List(Of String)()

                strQuery = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], " & _
                           "[fldSaleProductWeight], [fldSaleProductPrice], " & _
                           "[fldSaleProductQuantity], " & _
                           "[fldSaleProductDescription], [fldSaleProductTax], " & _
                           "[fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], " & _
                           "[fldSaleProductManualWeight], [fldSaleProductManualPrice], " & _
                           "[fldSaleProductWeightBased], [fldSaleProductCostPrice], " & _
                           "[GiftCardID], [ScannedBarcode], [IsWeightCalculated], " & _
                           "[ParentSaleProductID], [PosKitItemID], [PosKitID], " & _
                           "[Notes], [IsSpecial], " & _
                           "[PriceBreakPricePerUnitIncTax], " & _
                           "[PriceBreakTaxPerItem], " & _
                           "[Taxable], [ProductPLU], [Printed], " & _
                           "[GiftCardCode], " & _
                           "[IsPriceBreak] " & _
                           "FROM [SalesProducts]"


                For Each objParam As SqlParameter In aspParams

                    If Not objParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
                    End If

                    ' Every parameter gives an = condition whatever its value type, and Trim
                    ' strips the '@' to get the column name.
                    aryQueryFilter.Add(String.Format("[{0}] = {1}", objParam.ParameterName.Trim("@"c), objParam.ParameterName))

                Next

                If aryQueryFilter.Count > 0 Then
                    ' Conditions are joined with AND, so each added parameter narrows the result
                    ' further.
                    strQuery &= " WHERE " & String.Join(" AND ", aryQueryFilter.ToArray())
                End If

                ' The sort must come after the WHERE clause.
                strQuery &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdSelect As New SqlCommand(strQuery, scConnection)
                    cmdSelect.CommandTimeout = 60

                    ' Attaching the caller's parameters supplies values for the placeholders
                    ' written above. The sort clause contains no placeholders.
                    cmdSelect.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(cmdSelect)
                        Dim dsResult As New clsDsSalesProducts

                        ' The rows arrive in the order set by strOrderBy, or in no particular
                        ' order when it was empty.
                        daAdapter.Fill(dsResult, "SalesProducts")

                        Return dsResult
                    End Using
                End Using

            Catch tae As ThreadAbortException
                pt.Exception(tae)
                Throw

            Catch ex As Exception
                pt.Exception(ex)

                Throw New ApplicationException("clsDbSalesProducts.GetDataSet: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a DataSet populated with all records matching the supplied parameters, using LIKE for string values
    ''' </summary>
    ''' <param name="scConnection">A valid SqlConnection to the database</param>
    ''' <param name="aspParams">Array of SqlClient.SqlParameter</param>
    ''' <returns>DataSet populated with matching records</returns>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsSalesProducts
        ' Uses the same filter building as GetDataTableLikeSort, but adds no ORDER BY and returns
        ' the rows in a data set.
        Using pt As New modPerformance.TraceObject
            Try
                Dim strQuery As String


                Dim aryQueryFilter As New List(Of String)()

                strQuery = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], " & _
                           "[fldSaleProductWeight], [fldSaleProductPrice], " & _
                           "[fldSaleProductQuantity], " & _
                           "[fldSaleProductDescription], [fldSaleProductTax], " & _
                           "[fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], " & _
                           "[fldSaleProductManualWeight], [fldSaleProductManualPrice], " & _
                           "[fldSaleProductWeightBased], [fldSaleProductCostPrice], " & _
                           "[GiftCardID], [ScannedBarcode], [IsWeightCalculated], " & _
                           "[ParentSaleProductID], [PosKitItemID], [PosKitID], " & _
                           "[Notes], [IsSpecial], " & _
                           "[PriceBreakPricePerUnitIncTax], " & _
                           "[PriceBreakTaxPerItem], " & _
                           "[Taxable], [ProductPLU], [Printed], " & _
                           "[GiftCardCode], " & _
                           "[IsPriceBreak] " & _
                           "FROM [SalesProducts]"


                ' An empty ParamArray returns the entire table, just as in the other filtered
                ' variants.
                For Each objParam As SqlParameter In aspParams

                    If Not objParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
                    End If

                    ' LIKE or = is chosen per parameter, so one call can mix them. A String for
                    ' Notes and an Integer for PosKitID give [Notes] LIKE @Notes AND [PosKitID] =
                    ' @PosKitID.
                    If TypeOf objParam.Value Is String Then
                        aryQueryFilter.Add(String.Format("[{0}] LIKE {1}", objParam.ParameterName.Trim("@"c), objParam.ParameterName))
                    Else
                        aryQueryFilter.Add(String.Format("[{0}] = {1}", objParam.ParameterName.Trim("@"c), objParam.ParameterName))
                    End If

                Next

                If aryQueryFilter.Count > 0 Then
                    strQuery &= " WHERE " & String.Join(" AND ", aryQueryFilter.ToArray())
                End If

                Using cmdSelect As New SqlCommand(strQuery, scConnection)
                    cmdSelect.CommandTimeout = 60

                    ' Values reach the server as bound parameters, so any wildcards inside a
                    ' String value act as LIKE patterns, not as SQL text.
                    cmdSelect.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(cmdSelect)
                        Dim dsResult As New clsDsSalesProducts

                        daAdapter.Fill(dsResult, "SalesProducts")

                        Return dsResult
                    End Using
                End Using

            Catch tae As ThreadAbortException
                pt.Exception(tae)
                Throw

            Catch ex As Exception
                pt.Exception(ex)

                Throw New ApplicationException("clsDbSalesProducts.GetDataSet: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a DataSet populated with all records matching the supplied parameters in the specified sort order, using LIKE for string values
    ''' </summary>
    ''' <param name="strOrderBy">A string containing the Order By clause, excluding the Order By itself</param>
    ''' <param name="scConnection">A valid SqlConnection to the database</param>
    ''' <param name="aspParams">Array of SqlClient.SqlParameter</param>
    ''' <returns>DataSet populated with matching records</returns>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsSalesProducts
        ' Uses the same per-parameter LIKE or = filter as GetDataSetLike, then appends the
        ' caller's sort.
        Using pt As New modPerformance.TraceObject
            Try
                Dim strQuery As String


                Dim aryQueryFilter As New List(Of String)()

                strQuery = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], " & _
                           "[fldSaleProductWeight], [fldSaleProductPrice], " & _
                           "[fldSaleProductQuantity], " & _
                           "[fldSaleProductDescription], [fldSaleProductTax], " & _
                           "[fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], " & _
                           "[fldSaleProductManualWeight], [fldSaleProductManualPrice], " & _
                           "[fldSaleProductWeightBased], [fldSaleProductCostPrice], " & _
                           "[GiftCardID], [ScannedBarcode], [IsWeightCalculated], " & _
                           "[ParentSaleProductID], [PosKitItemID], [PosKitID], " & _
                           "[Notes], [IsSpecial], " & _
                           "[PriceBreakPricePerUnitIncTax], " & _
                           "[PriceBreakTaxPerItem], " & _
                           "[Taxable], [ProductPLU], [Printed], " & _
                           "[GiftCardCode], " & _
                           "[IsPriceBreak] " & _
                           "FROM [SalesProducts]"


                ' Each parameter is checked for the leading '@' before its condition is added.
                For Each objParam As SqlParameter In aspParams

                    If Not objParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
                    End If

                    ' Only String values get LIKE. Any other value, including DBNull.Value, is
                    ' compared with =.
                    If TypeOf objParam.Value Is String Then
                        aryQueryFilter.Add(String.Format("[{0}] LIKE {1}", objParam.ParameterName.Trim("@"c), objParam.ParameterName))
                    Else
                        aryQueryFilter.Add(String.Format("[{0}] = {1}", objParam.ParameterName.Trim("@"c), objParam.ParameterName))
                    End If

                Next

                If aryQueryFilter.Count > 0 Then
                    strQuery &= " WHERE " & String.Join(" AND ", aryQueryFilter.ToArray())
                End If

                ' strOrderBy goes after the WHERE clause, as given.
                strQuery &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' The finished text has the SELECT list, then the optional WHERE, then the ORDER
                ' BY, which is the order SQL requires.
                Using cmdSelect As New SqlCommand(strQuery, scConnection)
                    cmdSelect.CommandTimeout = 60

                    cmdSelect.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(cmdSelect)
                        Dim dsResult As New clsDsSalesProducts

                        ' Rows are placed in the data set's SalesProducts table in the sorted
                        ' order.
                        daAdapter.Fill(dsResult, "SalesProducts")

                        Return dsResult
                    End Using
                End Using

            Catch tae As ThreadAbortException
                pt.Exception(tae)
                Throw

            Catch ex As Exception
                pt.Exception(ex)

                Throw New ApplicationException("clsDbSalesProducts.GetDataSet: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Returns a DataSet containing the records by Primary Key
    ''' </summary>
    ''' <param name="scConnection">A valid SqlConnection to the database</param>
    ''' <param name="lngfldSaleID">Value for parameter 1</param>
    ''' <param name="intfldSaleProductID">Value for parameter 2</param>
    ''' <returns>DataSet structure</returns>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal lngfldSaleID As Long, ByVal intfldSaleProductID As Integer) As clsDsSalesProducts
        ' Performs the same two-column key lookup as GetDataTable, but wraps the result in the
        ' typed data set.
        Using pt As New modPerformance.TraceObject
            Try
                Dim strSelectQuery As String

                strSelectQuery = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], " & _
                                        "[fldSaleProductWeight], [fldSaleProductPrice], " & _
                                        "[fldSaleProductQuantity], [fldSaleProductDescription], " & _
                                        "[fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], " & _
                                        "[fldSaleProductManualWeight], [fldSaleProductManualPrice], " & _
                                        "[fldSaleProductWeightBased], [fldSaleProductCostPrice], " & _
                                        "[GiftCardID], [ScannedBarcode], [IsWeightCalculated], " & _
                                        "[ParentSaleProductID], [PosKitItemID], [PosKitID], " & _
                                        "[Notes], [IsSpecial], " & _
                                        "[PriceBreakPricePerUnitIncTax], " & _
                                        "[PriceBreakTaxPerItem], " & _
                                        "[Taxable], [ProductPLU], [Printed], " & _
                                        "[GiftCardCode], " & _
                                        "[IsPriceBreak] " & _
                                        "FROM [SalesProducts] " & _
                                        "WHERE [fldSaleID] = @fldSaleID AND [fldSaleProductID] = @fldSaleProductID"

                Using cmdSelect As New SqlCommand(strSelectQuery, scConnection)
                    cmdSelect.CommandTimeout = 60

                    ' The Long is bound as bigint and the Integer as int, both inferred by
                    ' AddWithValue from their .NET types.
                    cmdSelect.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                    cmdSelect.Parameters.AddWithValue("@fldSaleProductID", intfldSaleProductID)

                    Using daAdapter As New SqlDataAdapter(cmdSelect)
                        Dim dsResult As New clsDsSalesProducts

                        ' If no row has this pair of values, the SalesProducts table in the
                        ' returned data set is empty.
                        daAdapter.Fill(dsResult, "SalesProducts")

                        Return dsResult
                    End Using
                End Using

            Catch tae As ThreadAbortException
                pt.Exception(tae)
                Throw

            Catch ex As Exception
                pt.Exception(ex)

                Throw New ApplicationException("clsDbSalesProducts.GetDataSet: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a DataSet containing the records by Primary Key in a specified sort order
    ''' </summary>
    ''' <param name="strOrderBy">A String containing the sort order</param>
    ''' <param name="scConnection">A valid SqlConnection to the database</param>
    ''' <param name="lngfldSaleID">Value for parameter 1</param>
    ''' <param name="intfldSaleProductID">Value for parameter 2</param>
    ''' <returns>DataSet structure</returns>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal lngfldSaleID As Long, ByVal intfldSaleProductID As Integer) As clsDsSalesProducts
        ' Performs the key lookup of GetDataSet with a caller-given sort.
        Using pt As New modPerformance.TraceObject
            Try
                Dim strSelectQuery As String

                ' ORDER BY follows the WHERE clause directly in one string. With an empty
                ' strOrderBy the text ends in ...@fldSaleProductID ORDER BY (SELECT NULL).
                strSelectQuery = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], " & _
                                        "[fldSaleProductWeight], [fldSaleProductPrice], " & _
                                        "[fldSaleProductQuantity], [fldSaleProductDescription], " & _
                                        "[fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], " & _
                                        "[fldSaleProductManualWeight], [fldSaleProductManualPrice], " & _
                                        "[fldSaleProductWeightBased], [fldSaleProductCostPrice], " & _
                                        "[GiftCardID], [ScannedBarcode], [IsWeightCalculated], " & _
                                        "[ParentSaleProductID], [PosKitItemID], [PosKitID], " & _
                                        "[Notes], [IsSpecial], " & _
                                        "[PriceBreakPricePerUnitIncTax], " & _
                                        "[PriceBreakTaxPerItem], " & _
                                        "[Taxable], [ProductPLU], [Printed], " & _
                                        "[GiftCardCode], " & _
                                        "[IsPriceBreak] " & _
                                        "FROM [SalesProducts] " & _
                                        "WHERE [fldSaleID] = @fldSaleID AND [fldSaleProductID] = @fldSaleProductID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdSelect As New SqlCommand(strSelectQuery, scConnection)
                    cmdSelect.CommandTimeout = 60

                    ' The names must match the @fldSaleID and @fldSaleProductID placeholders
                    ' written into the query text above.
                    cmdSelect.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                    cmdSelect.Parameters.AddWithValue("@fldSaleProductID", intfldSaleProductID)

                    Using daAdapter As New SqlDataAdapter(cmdSelect)
                        Dim dsResult As New clsDsSalesProducts

                        ' The typed data set receives the rows under the table name SalesProducts,
                        ' as in every data-set function here.
                        daAdapter.Fill(dsResult, "SalesProducts")

                        Return dsResult
                    End Using
                End Using

            Catch tae As ThreadAbortException
                pt.Exception(tae)
                Throw

            Catch ex As Exception
                pt.Exception(ex)

                Throw New ApplicationException("clsDbSalesProducts.GetDataSet: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region

End Class
