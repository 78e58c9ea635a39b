' Reads rows of the SalesProducts table into the typed dataset, table and row classes that go with
' clsDbSalesProducts, and every query selects the same column list. The GetRecord methods run on a
' bare connection and return a whole dataset. The GetDataRow methods run inside the caller's
' transaction and return only the first row read, or Nothing. The GetDataTable methods also run
' inside the transaction and return a table of every matching row. Filters come either as the
' fixed key pair fldSaleID and fldSaleProductID, or as SqlParameter lists whose names double as
' column names, and the Like variants turn string-valued parameters into LIKE tests. Each call
' builds and disposes its own command and adapter, shares no state, and reports failures to a
' modPerformance.TraceObject before rethrowing.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbSalesProducts

#Region "Public Methods - Get Records"
   ''' <summary>
   ''' Looks up one sale line by fldSaleID and fldSaleProductID and returns it inside a new dataset.
   ''' No transaction is attached, so the connection must not have one pending, because ADO.NET
   ''' rejects a command that lacks the pending transaction. When no row matches, the dataset comes
   ''' back with no rows rather than Nothing.
   ''' </summary>
   Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal lngfldSaleID As Long, ByVal intfldSaleProductID As Integer) As clsDsSalesProducts
      ' The trace object lasts for the whole call, including the throw paths, because the Using
      ' disposes it however the method exits.
      Using udtTraceObject As New modPerformance.TraceObject
         Try
            Dim strSql As String = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts] WHERE [fldSaleID] = @fldSaleID AND [fldSaleProductID] = @fldSaleProductID"

            Using cmdData As New SqlCommand(strSql, scConnection)
               cmdData.CommandTimeout = 60   '   seconds.
               ' AddWithValue infers the SQL type from the .NET type, so the Long is sent as
               ' bigint and the Integer as int.
               cmdData.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
               cmdData.Parameters.AddWithValue("@fldSaleProductID", intfldSaleProductID)

               Using adData As New SqlDataAdapter(cmdData)
                  Dim dsData As New clsDsSalesProducts
                  ' Fill opens the connection if it is closed and closes it again afterwards, but
                  ' leaves an already open connection open. Rows go into the dataset's table named
                  ' SalesProducts, which Fill adds if the dataset lacks it.
                  adData.Fill(dsData, "SalesProducts")
                  ' Returning from inside the Using blocks still disposes the adapter and the
                  ' command, while the dataset passes to the caller, who then owns it.
                  Return dsData
               End Using
            End Using
         Catch XcptThread As System.Threading.ThreadAbortException
            udtTraceObject.Exception(XcptThread)
            Throw
         Catch XcptAny As Exception
            udtTraceObject.Exception(XcptAny)
            ' Any other error is reported and wrapped with the original kept as InnerException and
            ' its message appended. For example, a timeout surfaces as
            ' "clsDbSalesProducts.GetRecord: Error retrieving data from table "SalesProducts": "
            ' followed by the timeout text.
            Throw New ApplicationException("clsDbSalesProducts.GetRecord: Error retrieving data from table ""SalesProducts"": " & XcptAny.Message, XcptAny)
         End Try
      End Using
   End Function


   ''' <summary>
   ''' Builds the WHERE clause from the parameters themselves. Each parameter's name, stripped of
   ''' '@', is taken as the column to compare, and all the comparisons are joined with AND. With no
   ''' parameters the query has no WHERE and returns the whole table.
   ''' </summary>
   Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsSalesProducts
      Using udtTraceObject As New modPerformance.TraceObject
         Try
            Dim aslstWhere As New List(Of String)
            Dim strSql As String = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"
            For Each pParam As SqlParameter In aspParams
               ' A name without a leading '@' stops the build. This ApplicationException is itself
               ' caught by the general handler below and rewrapped, so callers see it as the
               ' InnerException.
               If Not pParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
               ' Trim removes '@' from both ends, so '@fldSaleID' yields '[fldSaleID] =
               ' @fldSaleID'. A name that is not a SalesProducts column is only rejected by the
               ' server when Fill runs.
               aslstWhere.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
            Next
            ' Example: parameters @fldSaleID and @Printed give ' WHERE [fldSaleID] = @fldSaleID
            ' AND [Printed] = @Printed'.
            If aslstWhere.Count > 0 Then strSql &= " WHERE " & Join(aslstWhere.ToArray, " AND ")

            Using cmdData As New SqlCommand(strSql, scConnection)
               cmdData.CommandTimeout = 60   '   seconds.
               ' The caller's own parameter objects are attached here. A SqlParameter that already
               ' belongs to another command's collection makes AddRange throw, so each call needs
               ' parameters that are not in use elsewhere.
               cmdData.Parameters.AddRange(aspParams)

               Using adData As New SqlDataAdapter(cmdData)
                  Dim dsData As New clsDsSalesProducts
                  adData.Fill(dsData, "SalesProducts")
                  Return dsData
               End Using
            End Using
         Catch XcptThread As System.Threading.ThreadAbortException
            udtTraceObject.Exception(XcptThread)
            Throw
         Catch XcptAny As Exception
            udtTraceObject.Exception(XcptAny)
            Throw New ApplicationException("clsDbSalesProducts.GetRecord: Error retrieving data from table ""SalesProducts"": " & XcptAny.Message, XcptAny)
         End Try
      End Using
   End Function


   ''' <summary>
   ''' Same as the parameter form of GetRecord, except that string-valued parameters are matched
   ''' with LIKE. The caller must put any wildcards in the value itself.
   ''' </summary>
   Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsSalesProducts
      Using udtTraceObject As New modPerformance.TraceObject
         Try
            Dim aslstWhere As New List(Of String)
            Dim strSql As String = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"
            For Each pParam As SqlParameter In aspParams
               If Not pParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
               ' Only a Value whose runtime type is String switches to LIKE; numbers, dates,
               ' DBNull and Nothing keep '='. Example: @Notes = '%late%' gives '[Notes] LIKE
               ' @Notes', while @fldSaleID = 5 gives '[fldSaleID] = @fldSaleID'. A string with no
               ' wildcard therefore matches like plain equality.
               If TypeOf pParam.Value Is String Then
                  aslstWhere.Add("[" & pParam.ParameterName.Trim("@"c) & "] LIKE " & pParam.ParameterName)
               Else
                  aslstWhere.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
               End If
            Next
            If aslstWhere.Count > 0 Then strSql &= " WHERE " & Join(aslstWhere.ToArray, " AND ")

            Using cmdData As New SqlCommand(strSql, scConnection)
               cmdData.CommandTimeout = 60   '   seconds.
               ' The same single-collection rule for SqlParameter applies here as in GetRecord.
               cmdData.Parameters.AddRange(aspParams)

               Using adData As New SqlDataAdapter(cmdData)
                  Dim dsData As New clsDsSalesProducts
                  adData.Fill(dsData, "SalesProducts")
                  Return dsData
               End Using
            End Using
         Catch XcptThread As System.Threading.ThreadAbortException
            udtTraceObject.Exception(XcptThread)
            Throw
         Catch XcptAny As Exception
            udtTraceObject.Exception(XcptAny)
            Throw New ApplicationException("clsDbSalesProducts.GetRecord: Error retrieving data from table ""SalesProducts"": " & XcptAny.Message, XcptAny)
         End Try
      End Using
   End Function


   ''' <summary>
   ''' Reads the whole table inside the caller's transaction and keeps only the first row read, or
   ''' returns Nothing when the table is empty. Without ORDER BY, SQL Server does not define which
   ''' row arrives first.
   ''' </summary>
   Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDbSalesProducts.clsDrSalesProducts
      Using udtTraceObject As New modPerformance.TraceObject
         ' Starts as Nothing so the result stays Nothing when no row is read. A failure never
         ' reaches the Return after the Try, because both handlers rethrow.
         Dim TypedDataRow As clsDbSalesProducts.clsDrSalesProducts = Nothing

         Try
            Dim strSql As String = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"
            ' The transaction must be passed when the connection has one pending. The read then
            ' runs within that transaction, so it sees the transaction's own uncommitted changes.
            Using cmdData As New SqlCommand(strSql, scConnection, stTransaction)
               cmdData.CommandTimeout = 60   '   seconds.

               Using adData As New SqlDataAdapter(cmdData)
                  ' The cast below relies on this typed table producing rows of clsDrSalesProducts
                  ' when Fill adds them.
                  Using dtData As New clsDtSalesProducts
                     adData.Fill(dtData)
                     ' Only Rows(0) is kept; any further rows are read into the table and then
                     ' dropped with it.
                     If dtData.Rows.Count > 0 Then TypedDataRow = CType(dtData.Rows(0), clsDbSalesProducts.clsDrSalesProducts)
                  End Using
               End Using
            End Using
         Catch XcptThread As System.Threading.ThreadAbortException
            udtTraceObject.Exception(XcptThread)
            Throw
         Catch XcptAny As Exception
            udtTraceObject.Exception(XcptAny)
            Throw New ApplicationException("clsDbSalesProducts.GetDataRow: Error retrieving data from table ""SalesProducts"": " & XcptAny.Message, XcptAny)
         End Try
         Return TypedDataRow
      End Using
   End Function


   ''' <summary>
   ''' Filtered form that tests equality on every parameter, joined with AND, inside the
   ''' transaction, and returns only the first matching row. An empty parameter list gives the same
   ''' result as the unfiltered GetDataRow.
   ''' </summary>
   Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDbSalesProducts.clsDrSalesProducts
      Using udtTraceObject As New modPerformance.TraceObject
         Dim TypedDataRow As clsDbSalesProducts.clsDrSalesProducts = Nothing

         Try
            Dim aslstWhere As New List(Of String)
            Dim strSql As String = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"
            For Each pParam As SqlParameter In aspParams
               If Not pParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
               ' Same mapping as in GetRecord: '@PosKitID' becomes '[PosKitID] = @PosKitID'.
               aslstWhere.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
            Next
            If aslstWhere.Count > 0 Then strSql &= " WHERE " & Join(aslstWhere.ToArray, " AND ")

            Using cmdData As New SqlCommand(strSql, scConnection, stTransaction)
               cmdData.CommandTimeout = 60   '   seconds.
               cmdData.Parameters.AddRange(aspParams)

               Using adData As New SqlDataAdapter(cmdData)
                  Using dtData As New clsDtSalesProducts
                     adData.Fill(dtData)
                     ' When the filter matches several rows, the server's return order decides
                     ' which one is kept.
                     If dtData.Rows.Count > 0 Then TypedDataRow = CType(dtData.Rows(0), clsDbSalesProducts.clsDrSalesProducts)
                  End Using
               End Using
            End Using
         Catch XcptThread As System.Threading.ThreadAbortException
            udtTraceObject.Exception(XcptThread)
            Throw
         Catch XcptAny As Exception
            udtTraceObject.Exception(XcptAny)
            Throw New ApplicationException("clsDbSalesProducts.GetDataRow: Error retrieving data from table ""SalesProducts"": " & XcptAny.Message, XcptAny)
         End Try
         Return TypedDataRow
      End Using
   End Function


   ''' <summary>
   ''' LIKE variant of the filtered GetDataRow, in which string values become LIKE patterns and
   ''' others stay '='. It returns the first matching row or Nothing.
   ''' </summary>
   Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDbSalesProducts.clsDrSalesProducts
      Using udtTraceObject As New modPerformance.TraceObject
         Dim TypedDataRow As clsDbSalesProducts.clsDrSalesProducts = Nothing

         Try
            Dim aslstWhere As New List(Of String)
            Dim strSql As String = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"
            For Each pParam As SqlParameter In aspParams
               If Not pParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
               ' Example: @ScannedBarcode = '123%' matches any barcode beginning with 123, and the
               ' first such row is returned.
               If TypeOf pParam.Value Is String Then
                  aslstWhere.Add("[" & pParam.ParameterName.Trim("@"c) & "] LIKE " & pParam.ParameterName)
               Else
                  aslstWhere.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
               End If
            Next
            If aslstWhere.Count > 0 Then strSql &= " WHERE " & Join(aslstWhere.ToArray, " AND ")

            Using cmdData As New SqlCommand(strSql, scConnection, stTransaction)
               cmdData.CommandTimeout = 60   '   seconds.
               cmdData.Parameters.AddRange(aspParams)

               Using adData As New SqlDataAdapter(cmdData)
                  Using dtData As New clsDtSalesProducts
                     adData.Fill(dtData)
                     If dtData.Rows.Count > 0 Then TypedDataRow = CType(dtData.Rows(0), clsDbSalesProducts.clsDrSalesProducts)
                  End Using
               End Using
            End Using
         Catch XcptThread As System.Threading.ThreadAbortException
            udtTraceObject.Exception(XcptThread)
            Throw
         Catch XcptAny As Exception
            udtTraceObject.Exception(XcptAny)
            Throw New ApplicationException("clsDbSalesProducts.GetDataRow: Error retrieving data from table ""SalesProducts"": " & XcptAny.Message, XcptAny)
         End Try
         Return TypedDataRow
      End Using
   End Function


   ''' <summary>
   ''' Key lookup inside the transaction. With fldSaleID and fldSaleProductID both fixed, the first
   ''' matching row is returned, and Nothing means no such sale line exists.
   ''' </summary>
   Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldSaleID As Long, ByVal intfldSaleProductID As Integer) As clsDbSalesProducts.clsDrSalesProducts
      Using udtTraceObject As New modPerformance.TraceObject
         Dim TypedDataRow As clsDbSalesProducts.clsDrSalesProducts = Nothing

         Try
            Dim strSql As String = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts] WHERE [fldSaleID] = @fldSaleID AND [fldSaleProductID] = @fldSaleProductID"
            Using cmdData As New SqlCommand(strSql, scConnection, stTransaction)
               cmdData.CommandTimeout = 60   '   seconds.
               cmdData.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
               cmdData.Parameters.AddWithValue("@fldSaleProductID", intfldSaleProductID)

               Using adData As New SqlDataAdapter(cmdData)
                  Using dtData As New clsDtSalesProducts
                     adData.Fill(dtData)
                     ' The typed row is returned even though its table is disposed here by the
                     ' Using.
                     If dtData.Rows.Count > 0 Then TypedDataRow = CType(dtData.Rows(0), clsDbSalesProducts.clsDrSalesProducts)
                  End Using
               End Using
            End Using
         Catch XcptThread As System.Threading.ThreadAbortException
            udtTraceObject.Exception(XcptThread)
            Throw
         Catch XcptAny As Exception
            udtTraceObject.Exception(XcptAny)
            Throw New ApplicationException("clsDbSalesProducts.GetDataRow: Error retrieving data from table ""SalesProducts"": " & XcptAny.Message, XcptAny)
         End Try
         Return TypedDataRow
      End Using
   End Function


   ''' <summary>
   ''' Reads every row of SalesProducts inside the transaction into a new typed table that the
   ''' caller owns. An empty table, not Nothing, means the table has no rows.
   ''' </summary>
   Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDbSalesProducts.clsDtSalesProducts
      Using udtTraceObject As New modPerformance.TraceObject
         Try
            Dim strSql As String = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"
            Using cmdData As New SqlCommand(strSql, scConnection, stTransaction)
               cmdData.CommandTimeout = 60   '   seconds.

               Using adData As New SqlDataAdapter(cmdData)
                  Dim dtData As New clsDtSalesProducts
                  ' Without an ORDER BY, the rows arrive in whatever order the server returns
                  ' them.
                  adData.Fill(dtData)
                  Return dtData
               End Using
            End Using
         Catch XcptThread As System.Threading.ThreadAbortException
            udtTraceObject.Exception(XcptThread)
            Throw
         Catch XcptAny As Exception
            udtTraceObject.Exception(XcptAny)
            Throw New ApplicationException("clsDbSalesProducts.GetDataTable: Error retrieving data from table ""SalesProducts"": " & XcptAny.Message, XcptAny)
         End Try
      End Using
   End Function


   ''' <summary>
   ''' Whole-table read ordered by strOrderBy. The text is checked before it is appended to the SQL,
   ''' because an ORDER BY list cannot be passed as a parameter.
   ''' </summary>
   Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDbSalesProducts.clsDtSalesProducts
      Using udtTraceObject As New modPerformance.TraceObject
         Try
            '   Only known columns, optionally followed by ASC or DESC, may be used for sorting.
            Dim astrColumns() As String = {"fldSaleID", "fldSaleProductID", "fldSaleProductCode", "fldSaleProductWeight", "fldSaleProductPrice", "fldSaleProductQuantity", "fldSaleProductDescription", "fldSaleProductTax", "fldSaleProductPriceOrg", "fldSaleProductPricePerUnit", "fldSaleProductManualWeight", "fldSaleProductManualPrice", "fldSaleProductWeightBased", "fldSaleProductCostPrice", "GiftCardID", "ScannedBarcode", "IsWeightCalculated", "ParentSaleProductID", "PosKitItemID", "PosKitID", "Notes", "IsSpecial", "PriceBreakPricePerUnitIncTax", "PriceBreakTaxPerItem", "Taxable", "ProductPLU", "Printed", "GiftCardCode", "IsPriceBreak"}
            ' If turns Nothing into '', but an empty or blank string still splits into one part
            ' with no words, which fails the check below, so a sort order is mandatory. A trailing
            ' comma fails the same way.
            For Each strPart As String In If(strOrderBy, "").Split(","c)
               Dim astrWords() As String = strPart.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
               ' Each comma-separated part must have one or two words: a listed column, bracketed
               ' or not and in any case, then optionally ASC or DESC in any case. Example:
               ' 'fldSaleID desc, [Notes]' passes; 'fldSaleID ASC NULLS' fails on its three words,
               ' and 'Price DESC' fails on the unknown column.
               If astrWords.Length < 1 OrElse astrWords.Length > 2 OrElse Not astrColumns.Contains(astrWords(0).TrimStart("["c).TrimEnd("]"c), StringComparer.OrdinalIgnoreCase) OrElse (astrWords.Length = 2 AndAlso Not {"ASC", "DESC"}.Contains(astrWords(1).ToUpperInvariant())) Then
                  Throw New ApplicationException("Invalid sort order: " & strOrderBy)
               End If
            Next

            ' strOrderBy is appended exactly as given, so its original case and brackets reach the
            ' server.
            Dim strSql As String = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts] ORDER BY " & strOrderBy
            Using cmdData As New SqlCommand(strSql, scConnection, stTransaction)
               cmdData.CommandTimeout = 60   '   seconds.

               Using adData As New SqlDataAdapter(cmdData)
                  Dim dtData As New clsDtSalesProducts
                  ' Rows are added in the order the server returns them, so the table keeps the
                  ' requested sort.
                  adData.Fill(dtData)
                  Return dtData
               End Using
            End Using
         Catch XcptThread As System.Threading.ThreadAbortException
            udtTraceObject.Exception(XcptThread)
            Throw
         Catch XcptAny As Exception
            udtTraceObject.Exception(XcptAny)
            Throw New ApplicationException("clsDbSalesProducts.GetDataTable: Error retrieving data from table ""SalesProducts"": " & XcptAny.Message, XcptAny)
         End Try
      End Using
   End Function


   Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDbSalesProducts.clsDtSalesProducts
      Using udtTraceObject As New modPerformance.TraceObject
         Try
            Dim aslstWhere As New List(Of String)
            Dim strSql As String = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"
            For Each pParam As SqlParameter In aspParams
               ' As in the other filtered methods, this error is caught below and rewrapped with
               ' the GetDataTable prefix.
               If Not pParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
               aslstWhere.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
            Next
            If aslstWhere.Count > 0 Then strSql &= " WHERE " & Join(aslstWhere.ToArray, " AND ")

            Using cmdData As New SqlCommand(strSql, scConnection, stTransaction)
               cmdData.CommandTimeout = 60   '   seconds.
               ' The parameters attach to this command, so they must not belong to another
               ' command's collection.
               cmdData.Parameters.AddRange(aspParams)

               Using adData As New SqlDataAdapter(cmdData)
                  Dim dtData As New clsDtSalesProducts
                  ' A filter that matches nothing leaves the table empty, and the empty table is
                  ' still returned rather than Nothing.
                  adData.Fill(dtData)
                  Return dtData
               End Using
            End Using
         Catch XcptThread As System.Threading.ThreadAbortException
            udtTraceObject.Exception(XcptThread)
            Throw
         Catch XcptAny As Exception
            udtTraceObject.Exception(XcptAny)
            Throw New ApplicationException("clsDbSalesProducts.GetDataTable: Error retrieving data from table ""SalesProducts"": " & XcptAny.Message, XcptAny)
         End Try
      End Using
   End Function

#End Region


End Class
