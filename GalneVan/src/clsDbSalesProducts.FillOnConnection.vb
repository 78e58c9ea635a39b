' Loads rows of the SalesProducts table into a caller's DataSet, always into a DataTable named
' "SalesProducts" and always with the same column list. The overloads differ in whether they open
' their own connection from g_strConnectionString or use the caller's (optionally inside the
' caller's transaction), in how the WHERE is formed (fixed on the two key columns, none, or built
' from the names of caller SqlParameters with = or LIKE) and in whether an ORDER BY is appended.
' Every overload wraps its work in a TraceObject, hands any exception to it, rethrows thread
' aborts unchanged and wraps every other failure in an ApplicationException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbSalesProducts


#Region "Fill Methods"


    ''' <summary>
    ''' Opens and closes its own connection, so it suits callers that hold none; only rows whose
    ''' fldSaleID and fldSaleProductID both equal the arguments are read. SqlDataAdapter.Fill
    ''' appends to an existing "SalesProducts" table (or refreshes rows by primary key if one is
    ''' defined), so calling twice on one DataSet does not clear rows from the earlier call.
    ''' </summary>
    Friend Shared Sub Fill(ByVal  dsDataSet as Data.DataSet, ByVal lngfldSaleID as long, ByVal intfldSaleProductID as integer)
        ' The trace object spans the whole call; the Using disposes it even when one of the catch
        ' blocks rethrows.
        Using poTrace as TraceObject = new TraceObject()
            Try

            ' The key filter is fixed text with @-parameters, so the key values never become part
            ' of the SQL string itself.
            Const cstrSql as String = _
				"SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice]," & _
				" [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit]," & _
				" [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated]," & _
                " [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]" & _
				" WHERE [fldSaleID] = @fldSaleID AND [fldSaleProductID] = @fldSaleProductID"

            ' The connection is created and owned here; the Using closes and disposes it even if
            ' Open, the command or Fill throws.
            Using scConnection as SqlConnection = new SqlConnection(g_strConnectionString)

                scConnection.Open()

                Using scCommand As SqlCommand= New SqlCommand(cstrSql, scConnection)
                ' Sixty seconds instead of the SqlCommand default of 30; a query still running
                ' after that fails with a timeout and lands in the general catch below.
                scCommand.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the .NET value, so the Long is sent as
                    ' bigint and the Integer as int; changing the argument types changes the
                    ' parameter types sent.
                    scCommand.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                    scCommand.Parameters.AddWithValue("@fldSaleProductID", intfldSaleProductID)
                    Using daDataAdapter as SqlDataAdapter= new SqlDataAdapter(scCommand)
                        ' The adapter runs the command on the connection opened above and leaves
                        ' it open, because it only opens and closes connections that it finds
                        ' closed.
                        daDataAdapter.Fill(dsDataSet, "SalesProducts")
                    End Using
                End Using

                ' Closes explicitly on the success path; on an exception the End Using does the
                ' same.
                scConnection.Close()
            End Using

            Catch oExcept As System.Threading.ThreadAbortException
                ' Thread aborts are logged and rethrown as they are, not wrapped; this catch must
                ' stay ahead of the general one, or an abort would be caught there and wrapped in
                ' an ApplicationException.
                poTrace.Exception(oExcept)
                Throw

            Catch oExcept As Exception
                poTrace.Exception(oExcept)
                ' Any other failure, such as a failed Open or a timeout, is logged and rethrown as
                ' an ApplicationException that keeps the original as InnerException and appends
                ' its message to the text.
                Throw new ApplicationException("clsDbSalesProducts.Fill: Error retrieving data from table ""SalesProducts"": " & oExcept.message, oExcept)

            End Try
        End Using
    End Sub
    ''' <summary>
    ''' strOrderBy is spliced after ORDER BY exactly as given, because column names cannot be sent
    ''' as parameters. It must be a T-SQL sort list built in code, for example
    ''' "[fldSaleProductID] DESC".
    ''' </summary>
    Friend Shared Sub FillSort(ByVal  dsDataSet as Data.DataSet , ByVal  strOrderBy as String , ByVal lngfldSaleID as long, ByVal intfldSaleProductID as integer)
        ' Same connection handling and key filter as the Fill above; only the ORDER BY differs.
        Using poTrace as TraceObject = new TraceObject()
            Try

            ' Dim rather than Const, because the text now depends on strOrderBy. When strOrderBy
            ' is Nothing or empty the clause becomes " ORDER BY (SELECT NULL)", valid T-SQL that
            ' sorts by a constant and so imposes no order; for "[fldSaleProductID] DESC" it
            ' becomes " ORDER BY [fldSaleProductID] DESC".
            Dim cstrSql as String = _
				"SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice]," & _
				" [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit]," & _
				" [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated]," & _
                " [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]" & _
				" WHERE [fldSaleID] = @fldSaleID AND [fldSaleProductID] = @fldSaleProductID" & _
				" ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

            Using scConnection as SqlConnection = new SqlConnection(g_strConnectionString)

                scConnection.Open()

                Using scCommand As SqlCommand= New SqlCommand(cstrSql, scConnection)
				scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                    scCommand.Parameters.AddWithValue("@fldSaleProductID", intfldSaleProductID)
                    Using daDataAdapter as SqlDataAdapter= new SqlDataAdapter(scCommand)
                        daDataAdapter.Fill(dsDataSet, "SalesProducts")
                    End Using
                End Using

                scConnection.Close()
            End Using

            Catch oExcept As System.Threading.ThreadAbortException
                poTrace.Exception(oExcept)
                Throw

            Catch oExcept As Exception
                poTrace.Exception(oExcept)
                Throw new ApplicationException("clsDbSalesProducts.Fill: Error retrieving data from table ""SalesProducts"": " & oExcept.message, oExcept)

            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Reads every row of the table, with no WHERE, over a connection the caller owns and must
    ''' dispose. If the connection is closed, SqlDataAdapter.Fill opens it for the query and closes
    ''' it again; if it is open, it is left open. The command gets no transaction, so a connection
    ''' with a pending local transaction is rejected by SqlClient here; the overload taking a
    ''' SqlTransaction covers that case.
    ''' </summary>
    Friend Shared Sub Fill(ByVal  dsDataSet as Data.DataSet , ByVal  scConnection as SqlConnection )
        Using poTrace as TraceObject = new TraceObject()
            Try

            Const cstrSql as String = _
				"SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice]," & _
				" [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit]," & _
				" [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated]," & _
                " [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"

            ' Only the command and adapter are disposed here; scConnection is not, so it stays
            ' usable by the caller afterwards.
            Using scCommand As SqlCommand = New SqlCommand(cstrSql, scConnection)
			scCommand.CommandTimeout = 60
                Using daDataAdapter as SqlDataAdapter= new SqlDataAdapter(scCommand)
                    daDataAdapter.Fill(dsDataSet, "SalesProducts")
                End Using
            End Using

            Catch oExcept As System.Threading.ThreadAbortException
                poTrace.Exception(oExcept)
                Throw

            Catch oExcept As Exception
                poTrace.Exception(oExcept)
                Throw new ApplicationException("clsDbSalesProducts.Fill: Error retrieving data from table ""SalesProducts"": " & oExcept.message, oExcept)

            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Whole-table read over the caller's connection, ordered by strOrderBy, or by (SELECT NULL)
    ''' when it is Nothing or empty, which gives no defined row order.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal  dsDataSet as Data.DataSet , ByVal  strOrderBy as String , ByVal  scConnection as SqlConnection )
        Using poTrace as TraceObject = new TraceObject()
            Try

            Dim cstrSql as String = _
				"SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice]," & _
				" [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit]," & _
				" [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated]," & _
                " [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]" & _
				" ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

            Using scCommand As SqlCommand = New SqlCommand(cstrSql, scConnection)
			scCommand.CommandTimeout = 60
                Using daDataAdapter as SqlDataAdapter= new SqlDataAdapter(scCommand)
                    daDataAdapter.Fill(dsDataSet, "SalesProducts")
                End Using
            End Using

            Catch oExcept As System.Threading.ThreadAbortException
                poTrace.Exception(oExcept)
                Throw

            Catch oExcept As Exception
                poTrace.Exception(oExcept)
                Throw new ApplicationException("clsDbSalesProducts.Fill: Error retrieving data from table ""SalesProducts"": " & oExcept.message, oExcept)

            End Try
        End Using
    End Sub
    Friend Shared Sub Fill(ByVal  dsDataSet as Data.DataSet , ByVal  scConnection as SqlConnection , ByVal ParamArray aspParams() as SqlParameter )
        Using poTrace as TraceObject = new TraceObject()
            Try

            ' Collects one condition text per parameter, in argument order.
            Dim  lstrWhere as List(Of String)= new List(Of String)()
            dim aspParam as SqlParameter

            Dim  strSql as String = _
				"SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice]," & _
				" [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit]," & _
				" [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated]," & _
                " [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"

            For Each aspParam In aspParams
                ' The name doubles as the SQL variable name, so it must start with '@'. This
                ' exception is thrown inside the Try, so the general catch wraps it again and the
                ' caller sees it as the InnerException of the usual "Error retrieving data"
                ' ApplicationException.
                If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)

                ' Trim removes '@' from both ends of the name, so "@Notes" yields the column
                ' [Notes]. The name goes into the SQL text as given, so it must be an actual
                ' column of SalesProducts or the query fails when it runs.
                lstrWhere.Add("[" & aspParam.ParameterName.Trim(New Char(){"@"c}) & "] = " & aspParam.ParameterName)
            Next

            ' Join puts " AND " only between items; the Count test keeps a bare WHERE out of the
            ' text when aspParams is empty.
            If lstrWhere.Count > 0 Then strSql &= " WHERE " & Join(lstrWhere.ToArray(), " AND ")

            Using scCommand As SqlCommand= New SqlCommand(strSql, scConnection)
			scCommand.CommandTimeout = 60
                ' The caller's SqlParameter objects themselves go into this command's collection,
                ' so an instance already held by another command's collection cannot be passed in;
                ' values and types are whatever the caller set on them.
                scCommand.Parameters.AddRange(aspParams)
                Using daDataAdapter as SqlDataAdapter= new SqlDataAdapter(scCommand)
                    daDataAdapter.Fill(dsDataSet, "SalesProducts")
                End Using
            End Using

            Catch oExcept As System.Threading.ThreadAbortException
                poTrace.Exception(oExcept)
                Throw

            Catch oExcept As Exception
                poTrace.Exception(oExcept)
                Throw new ApplicationException("clsDbSalesProducts.Fill: Error retrieving data from table ""SalesProducts"": " & oExcept.message, oExcept)

            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Same filter building as the ParamArray Fill above, followed by an ORDER BY.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal  dsDataSet as Data.DataSet , ByVal  strOrderBy as String , ByVal  scConnection as SqlConnection , ByVal ParamArray aspParams() as SqlParameter )
        Using poTrace as TraceObject = new TraceObject()
            Try

            Dim  lstrWhere as List(Of String)= new List(Of String)()
            dim aspParam as SqlParameter

            Dim  strSql as String = _
				"SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice]," & _
				" [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit]," & _
				" [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated]," & _
                " [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"

            For Each aspParam In aspParams
                If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)

                lstrWhere.Add("[" & aspParam.ParameterName.Trim(New Char(){"@"c}) & "] = " & aspParam.ParameterName)
            Next

            If lstrWhere.Count > 0 Then strSql &= " WHERE " & Join(lstrWhere.ToArray(), " AND ")
            ' Appended after the WHERE, since T-SQL requires ORDER BY to follow it; an empty or
            ' Nothing strOrderBy falls back to (SELECT NULL), so the clause is always present and
            ' always well formed.
            strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

            Using scCommand As SqlCommand= New SqlCommand(strSql, scConnection)
			scCommand.CommandTimeout = 60
                scCommand.Parameters.AddRange(aspParams)
                Using daDataAdapter as SqlDataAdapter= new SqlDataAdapter(scCommand)
                    daDataAdapter.Fill(dsDataSet, "SalesProducts")
                End Using
            End Using

            Catch oExcept As System.Threading.ThreadAbortException
                poTrace.Exception(oExcept)
                Throw

            Catch oExcept As Exception
                poTrace.Exception(oExcept)
                Throw new ApplicationException("clsDbSalesProducts.Fill: Error retrieving data from table ""SalesProducts"": " & oExcept.message, oExcept)

            End Try
        End Using
    End Sub
    Friend Shared Sub FillLike(ByVal  dsDataSet as Data.DataSet , ByVal  scConnection as SqlConnection , ByVal ParamArray aspParams() as SqlParameter )
        Using poTrace as TraceObject = new TraceObject()
            Try

            Dim  lstrWhere as List(Of String)= new List(Of String)()
            dim aspParam as SqlParameter

            Dim  strSql as String = _
				"SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice]," & _
				" [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit]," & _
				" [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated]," & _
                " [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"

            For Each aspParam In aspParams
                If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)

                ' Only a value whose runtime type is String picks LIKE; Nothing, DBNull, numbers
                ' and dates all fall through to =, so a parameter whose Value is still unset gets
                ' an equality test.
                If TypeOf aspParam.Value Is String Then
					lstrWhere.Add("[" & aspParam.ParameterName.Trim(New Char(){"@"c}) & "] LIKE " & aspParam.ParameterName)
				Else
					lstrWhere.Add("[" & aspParam.ParameterName.Trim(New Char(){"@"c}) & "] = " & aspParam.ParameterName)
				End If
            Next

            If lstrWhere.Count > 0 Then strSql &= " WHERE " & Join(lstrWhere.ToArray(), " AND ")

            Using scCommand As SqlCommand= New SqlCommand(strSql, scConnection)
			scCommand.CommandTimeout = 60
                scCommand.Parameters.AddRange(aspParams)
                Using daDataAdapter as SqlDataAdapter= new SqlDataAdapter(scCommand)
                    daDataAdapter.Fill(dsDataSet, "SalesProducts")
                End Using
            End Using

            Catch oExcept As System.Threading.ThreadAbortException
                poTrace.Exception(oExcept)
                Throw

            Catch oExcept As Exception
                poTrace.Exception(oExcept)
                Throw new ApplicationException("clsDbSalesProducts.Fill: Error retrieving data from table ""SalesProducts"": " & oExcept.message, oExcept)

            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Combines the LIKE/= filter of FillLike with the ORDER BY handling of FillSort; the WHERE is
    ''' added before the ORDER BY.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal  dsDataSet as Data.DataSet , ByVal  strOrderBy as String , ByVal  scConnection as SqlConnection , ByVal ParamArray aspParams() as SqlParameter )
        Using poTrace as TraceObject = new TraceObject()
            Try

            Dim  lstrWhere as List(Of String)= new List(Of String)()
            dim aspParam as SqlParameter

            Dim  strSql as String = _
				"SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice]," & _
				" [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit]," & _
				" [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated]," & _
                " [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"

            For Each aspParam In aspParams
                If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)

                If TypeOf aspParam.Value Is String Then
					lstrWhere.Add("[" & aspParam.ParameterName.Trim(New Char(){"@"c}) & "] LIKE " & aspParam.ParameterName)
				Else
					lstrWhere.Add("[" & aspParam.ParameterName.Trim(New Char(){"@"c}) & "] = " & aspParam.ParameterName)
				End If
            Next

            If lstrWhere.Count > 0 Then strSql &= " WHERE " & Join(lstrWhere.ToArray(), " AND ")
            ' (SELECT NULL) keeps the clause valid when strOrderBy is Nothing or empty.
            strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

            Using scCommand As SqlCommand= New SqlCommand(strSql, scConnection)
			scCommand.CommandTimeout = 60
                scCommand.Parameters.AddRange(aspParams)
                Using daDataAdapter as SqlDataAdapter= new SqlDataAdapter(scCommand)
                    daDataAdapter.Fill(dsDataSet, "SalesProducts")
                End Using
            End Using

            Catch oExcept As System.Threading.ThreadAbortException
                poTrace.Exception(oExcept)
                Throw

            Catch oExcept As Exception
                poTrace.Exception(oExcept)
                Throw new ApplicationException("clsDbSalesProducts.Fill: Error retrieving data from table ""SalesProducts"": " & oExcept.message, oExcept)

            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Key lookup on fldSaleID and fldSaleProductID, like the first Fill, but over the caller's
    ''' connection, which this method neither opens nor closes itself (Fill opens and closes it only
    ''' if it was closed).
    ''' </summary>
    Friend Shared Sub Fill(ByVal  dsDataSet as Data.DataSet , ByVal  scConnection as SqlConnection , ByVal lngfldSaleID as long, ByVal intfldSaleProductID as integer)
        Using poTrace as TraceObject = new TraceObject()
            Try

            Const cstrSql as String = _
				"SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice]," & _
				" [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit]," & _
				" [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated]," & _
                " [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]" & _
				" WHERE [fldSaleID] = @fldSaleID AND [fldSaleProductID] = @fldSaleProductID"

            Using scCommand As SqlCommand= New SqlCommand(cstrSql, scConnection)
			scCommand.CommandTimeout = 60
                ' Parameter names match the @-names in the fixed WHERE text; the Long is sent as
                ' bigint and the Integer as int.
                scCommand.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                scCommand.Parameters.AddWithValue("@fldSaleProductID", intfldSaleProductID)
                Using daDataAdapter as SqlDataAdapter= new SqlDataAdapter(scCommand)
                    daDataAdapter.Fill(dsDataSet, "SalesProducts")
                End Using
            End Using

            Catch oExcept As System.Threading.ThreadAbortException
                poTrace.Exception(oExcept)
                Throw

            Catch oExcept As Exception
                poTrace.Exception(oExcept)
                Throw new ApplicationException("clsDbSalesProducts.Fill: Error retrieving data from table ""SalesProducts"": " & oExcept.message, oExcept)

            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Key lookup with ordering over the caller's connection. Since the filter names both keys, the
    ''' ORDER BY only has an effect when several rows share the same pair.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal  dsDataSet as Data.DataSet , ByVal  strOrderBy as String , ByVal  scConnection as SqlConnection , ByVal lngfldSaleID as long, ByVal intfldSaleProductID as integer)
        Using poTrace as TraceObject = new TraceObject()
            Try

            Dim cstrSql as String = _
				"SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice]," & _
				" [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit]," & _
				" [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated]," & _
                " [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]" & _
				" WHERE [fldSaleID] = @fldSaleID AND [fldSaleProductID] = @fldSaleProductID" & _
				" ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

            Using scCommand As SqlCommand= New SqlCommand(cstrSql, scConnection)
			scCommand.CommandTimeout = 60
                scCommand.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                scCommand.Parameters.AddWithValue("@fldSaleProductID", intfldSaleProductID)
                Using daDataAdapter as SqlDataAdapter= new SqlDataAdapter(scCommand)
                    daDataAdapter.Fill(dsDataSet, "SalesProducts")
                End Using
            End Using

            Catch oExcept As System.Threading.ThreadAbortException
                poTrace.Exception(oExcept)
                Throw

            Catch oExcept As Exception
                poTrace.Exception(oExcept)
                Throw new ApplicationException("clsDbSalesProducts.Fill: Error retrieving data from table ""SalesProducts"": " & oExcept.message, oExcept)

            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Whole-table read enlisted in the caller's transaction. SqlClient rejects a command on a
    ''' connection with a pending local transaction unless its Transaction is set, so this overload
    ''' is the one to use inside a transaction; stTransaction must belong to scConnection, and
    ''' committing or rolling back stays with the caller.
    ''' </summary>
    Friend Shared Sub Fill(ByVal  dsDataSet as Data.DataSet , ByVal  scConnection as SqlConnection , ByVal stTransaction as SqlTransaction )
        Using poTrace as TraceObject = new TraceObject()
            Try

            Const cstrSql as String = _
				"SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice]," & _
				" [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit]," & _
				" [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated]," & _
                " [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"

            ' Passing stTransaction to the constructor sets Transaction before the adapter runs
            ' the command, so the rows read include the transaction's own uncommitted changes.
            Using scCommand As SqlCommand= New SqlCommand(cstrSql, scConnection, stTransaction)
			scCommand.CommandTimeout = 60
                Using daDataAdapter as SqlDataAdapter= new SqlDataAdapter(scCommand)
                    daDataAdapter.Fill(dsDataSet, "SalesProducts")
                End Using
            End Using

            Catch oExcept As System.Threading.ThreadAbortException
                poTrace.Exception(oExcept)
                Throw

            Catch oExcept As Exception
                poTrace.Exception(oExcept)
                Throw new ApplicationException("clsDbSalesProducts.Fill: Error retrieving data from table ""SalesProducts"": " & oExcept.message, oExcept)

            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Ordered whole-table read inside the caller's transaction, with the same (SELECT NULL)
    ''' fallback when strOrderBy is Nothing or empty.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal  dsDataSet as Data.DataSet , ByVal  strOrderBy as String , ByVal  scConnection as SqlConnection , ByVal stTransaction as SqlTransaction )
        Using poTrace as TraceObject = new TraceObject()
            Try

            Dim cstrSql as String = _
				"SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice]," & _
				" [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit]," & _
				" [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated]," & _
                " [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]" & _
				" ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

            Using scCommand As SqlCommand= New SqlCommand(cstrSql, scConnection, stTransaction)
			scCommand.CommandTimeout = 60
                Using daDataAdapter as SqlDataAdapter= new SqlDataAdapter(scCommand)
                    daDataAdapter.Fill(dsDataSet, "SalesProducts")
                End Using
            End Using

            Catch oExcept As System.Threading.ThreadAbortException
                poTrace.Exception(oExcept)
                Throw

            Catch oExcept As Exception
                poTrace.Exception(oExcept)
                Throw new ApplicationException("clsDbSalesProducts.Fill: Error retrieving data from table ""SalesProducts"": " & oExcept.message, oExcept)

            End Try
        End Using
    End Sub

#End Region

End Class
