' Reads rows of the SalesProducts table from SQL Server into the typed clsDtSalesProducts table,
' or into a single clsDrSalesProducts row, and every method selects the same column list. Each
' call opens its own SqlConnection from the shared g_strConnectionString and runs one SELECT
' through a SqlDataAdapter with a 60-second timeout. It closes the connection before returning, so
' no connection or transaction is shared between calls. Filters come either from the fixed key
' pair fldSaleID and fldSaleProductID or from caller-built SqlParameter objects whose names double
' as column names; the Like variants compare string-valued parameters with LIKE instead of =.
' Optional sort text is appended after any WHERE clause. Failures are passed to a TraceObject and
' rethrown: thread aborts unchanged, everything else wrapped in an ApplicationException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbSalesProducts

#Region "Methods"

#Region "Get Data"

#Region "Advanced Parameterized Queries"

	Friend Shared Function GetDataRowLike(ParamArray aspParams() As SqlParameter) As clsDrSalesProducts
		' The trace object sits in a Using around the whole body, so it is disposed on both the
		' return and the throw paths; the catch blocks report to it before rethrowing.
		Using tiMe As New TraceObject
			' Setup return value
			Dim dr As clsDrSalesProducts = Nothing
			Try
				Dim strSQL As String
				Dim spParam As SqlParameter

				' One predicate per parameter is collected here and later joined with AND, so a
				' row must meet every condition to match.
				Dim lstWhere As New List(Of String)
				strSQL = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"
				For Each spParam In aspParams
					' The '@' check comes first because the same name is written both as the
					' placeholder and, after Trim("@"c), as the bracketed column; Trim strips '@'
					' from both ends, so "@@Notes" also becomes [Notes].
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' Only String values switch to LIKE; numbers, dates, booleans and DBNull use
					' =, and under SQL null rules an = comparison with a DBNull value matches no
					' row.
					If TypeOf spParam.Value Is String Then
						' No wildcards are added here, so the caller must put % or _ into the
						' value; a string without them acts much like an equality test.
						lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				' With an empty parameter array no WHERE clause is added and the query reads the
				' whole table.
				If lstWhere.Count > 0 Then
					' Two parameters, @fldSaleID = 5 and @Notes = "gift%", give " WHERE
					' [fldSaleID] = @fldSaleID AND [Notes] LIKE @Notes".
					strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
				End If

				' Create Command
				Using scnConnection As New SqlConnection(g_strConnectionString)
					' The connection is opened before Fill, so the adapter uses it as it is and
					' leaves it open; the Using block closes it even if Fill throws.
					scnConnection.Open()
					Using cmdCommand As New SqlCommand(strSQL, scnConnection)
						' Sixty seconds before the command fails with a timeout, which then lands
						' in the general catch below.
						cmdCommand.CommandTimeout = 60
						' Add the parameters
						cmdCommand.Parameters.AddRange(aspParams)

						' The caller's SqlParameter objects were added as they are; SqlClient lets
						' a parameter belong to only one command's collection at a time, so each
						' call needs parameter objects not already added to another command.
						Using daAdapter As New SqlDataAdapter(cmdCommand)
							Using dt As New clsDtSalesProducts
								' Fill maps the result columns onto the typed table by name; only
								' Rows(0) is taken from it.
								daAdapter.Fill(dt)
								' When the result is empty dr stays Nothing, so callers must test
								' for Nothing before reading columns.
								If dt.Rows.Count > 0 Then
									dr = dt.Rows(0)
								End If
							End Using
						End Using
					End Using
					scnConnection.Close()
				End Using
			Catch exTE As Threading.ThreadAbortException
				' This catch must stay ahead of the general Exception catch; otherwise the abort
				' would be wrapped in an ApplicationException.
				tiMe.Exception(exTE)
				Throw ' Don't raise a new error when the thread abort error occurs ("Response.End" which causes the thread to be aborted)
			Catch ex As Exception
				tiMe.Exception(ex)
				' Every other failure, including the ApplicationException from the '@' check
				' above, is wrapped again here with a prefixed message and the original kept as
				' InnerException.
				Throw New ApplicationException("clsDbSalesProducts.GetDataRow: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)
			End Try
			' Return function value
			Return dr
		End Using
	End Function

	''' <summary>
	''' Looks up one row by the fldSaleID and fldSaleProductID pair and returns it, or Nothing when
	''' no row has that pair; if several rows shared the pair, only the first returned would be
	''' kept.
	''' </summary>
	Friend Shared Function GetDataRow(lngfldSaleID As Long, intfldSaleProductID As Integer) As clsDrSalesProducts
		Using tiMe As New TraceObject
			' Setup return value
			Dim dr As clsDrSalesProducts = Nothing
			Try

				Dim strSQL As String = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts] WHERE [fldSaleID] = @fldSaleID AND [fldSaleProductID] = @fldSaleProductID"
				' Create Command
				Using scnConnection As New SqlConnection(g_strConnectionString)
					scnConnection.Open()
					Using cmdCommand As New SqlCommand(strSQL, scnConnection)
						cmdCommand.CommandTimeout = 60
						' Add the parameters
						cmdCommand.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
						' AddWithValue takes the SQL type from the .NET type, so the Long becomes
						' a bigint parameter and the Integer an int parameter.
						cmdCommand.Parameters.AddWithValue("@fldSaleProductID", intfldSaleProductID)
						' Execute the query
						Using daAdapter As New SqlDataAdapter(cmdCommand)
							Using dt As New clsDtSalesProducts
								daAdapter.Fill(dt)
								' No matching row leaves dr as Nothing.
								If dt.Rows.Count > 0 Then
									dr = dt.Rows(0)
								End If
							End Using
						End Using
					End Using
					scnConnection.Close()
				End Using
			Catch exTE As Threading.ThreadAbortException
				tiMe.Exception(exTE)
				Throw ' Don't raise a new error when the thread abort error occurs ("Response.End" which causes the thread to be aborted)
			Catch ex As Exception
				tiMe.Exception(ex)
				' Any failure except a thread abort reaches the caller as an ApplicationException
				' carrying the original as InnerException.
				Throw New ApplicationException("clsDbSalesProducts.GetDataRow: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)
			End Try
			' Return function value
			Return dr
		End Using
	End Function

	''' <summary>
	''' Reads the entire table with no filter and no ORDER BY, so row order is whatever the server
	''' returns; an empty table yields an empty clsDtSalesProducts, not Nothing.
	''' </summary>
	Friend Shared Function GetDataTable() As clsDtSalesProducts
		Using tiMe As New TraceObject
			' Setup return value
			Dim dt As clsDtSalesProducts
			Try

				Dim strSQL As String = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"
				' Create Command
				Using scnConnection As New SqlConnection(g_strConnectionString)
					scnConnection.Open()
					Using cmdCommand As New SqlCommand(strSQL, scnConnection)
						cmdCommand.CommandTimeout = 60
						' Execute the query
						Using daAdapter As New SqlDataAdapter(cmdCommand)
							' dt is created only here and is not in a Using because it is returned
							' to the caller. Every path that would leave it unassigned throws
							' instead, so Return dt runs only after Fill.
							dt = New clsDtSalesProducts
							daAdapter.Fill(dt)
						End Using
					End Using
					scnConnection.Close()
				End Using
			Catch exTE As Threading.ThreadAbortException
				tiMe.Exception(exTE)
				Throw ' Don't raise a new error when the thread abort error occurs ("Response.End" which causes the thread to be aborted)
			Catch ex As Exception
				tiMe.Exception(ex)
				Throw New ApplicationException("clsDbSalesProducts.GetDataTable: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)
			End Try
			' Return function value
			Return dt
		End Using
	End Function

	''' <summary>
	''' strOrderBy is appended as SQL text, not as a parameter, so it must be a valid ORDER BY list
	''' such as "[fldSaleID], [fldSaleProductID] DESC".
	''' </summary>
	Friend Shared Function GetDataTableSort(strOrderBy As String) As clsDtSalesProducts
		Using tiMe As New TraceObject
			' Setup return value
			Dim dt As clsDtSalesProducts
			Try

				' When strOrderBy is Nothing or empty the query ends in "ORDER BY (SELECT NULL)",
				' which SQL Server accepts as a constant sort expression and which leaves the
				' order unspecified; otherwise the text is pasted in unchanged, e.g.
				' "[fldSaleProductID] DESC".
				Dim strSQL As String = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				' Create Command
				Using scnConnection As New SqlConnection(g_strConnectionString)
					scnConnection.Open()
					Using cmdCommand As New SqlCommand(strSQL, scnConnection)
						cmdCommand.CommandTimeout = 60
						' Execute the query
						Using daAdapter As New SqlDataAdapter(cmdCommand)
							dt = New clsDtSalesProducts
							daAdapter.Fill(dt)
						End Using
					End Using
					scnConnection.Close()
				End Using
			Catch exTE As Threading.ThreadAbortException
				tiMe.Exception(exTE)
				Throw ' Don't raise a new error when the thread abort error occurs ("Response.End" which causes the thread to be aborted)
			Catch ex As Exception
				tiMe.Exception(ex)
				Throw New ApplicationException("clsDbSalesProducts.GetDataTable: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)
			End Try
			' Return function value
			Return dt
		End Using
	End Function

	''' <summary>
	''' Returns all rows whose columns equal every given parameter value; unlike the Like variants,
	''' string values are compared with = too, so a % in a value is matched literally.
	''' </summary>
	Friend Shared Function GetDataTable(ParamArray aspParams() As SqlParameter) As clsDtSalesProducts
		Using tiMe As New TraceObject
			' Setup return value
			Dim dt As clsDtSalesProducts
			Try
				Dim strSQL As String
				Dim spParam As SqlParameter

				Dim lstWhere As New List(Of String)
				strSQL = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"
				For Each spParam In aspParams
					' Same '@' rule as above: the name serves as the placeholder and, once
					' trimmed, as the column name.
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' A parameter named "@fldSaleID" produces "[fldSaleID] = @fldSaleID"; a name
					' that is not a column of SalesProducts makes the server reject the query,
					' which surfaces as the wrapped ApplicationException.
					lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If lstWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
				End If

				' Create Command
				Using scnConnection As New SqlConnection(g_strConnectionString)
					scnConnection.Open()
					Using cmdCommand As New SqlCommand(strSQL, scnConnection)
						cmdCommand.CommandTimeout = 60
						' Add the parameters
						cmdCommand.Parameters.AddRange(aspParams)

						Using daAdapter As New SqlDataAdapter(cmdCommand)
							dt = New clsDtSalesProducts
							' Fill adds one row per match; no match leaves the typed table empty.
							daAdapter.Fill(dt)
						End Using
					End Using
					scnConnection.Close()
				End Using
			Catch exTE As Threading.ThreadAbortException
				tiMe.Exception(exTE)
				Throw ' Don't raise a new error when the thread abort error occurs ("Response.End" which causes the thread to be aborted)
			Catch ex As Exception
				tiMe.Exception(ex)
				Throw New ApplicationException("clsDbSalesProducts.GetDataTable: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)
			End Try
			' Return function value
			Return dt
		End Using
	End Function

	''' <summary>
	''' Filters by equality like the ParamArray GetDataTable, then sorts by strOrderBy, with the
	''' same "(SELECT NULL)" fallback when it is empty.
	''' </summary>
	Friend Shared Function GetDataTableSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDtSalesProducts
		Using tiMe As New TraceObject
			' Setup return value
			Dim dt As clsDtSalesProducts
			Try
				Dim strSQL As String
				Dim spParam As SqlParameter

				Dim lstWhere As New List(Of String)
				strSQL = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If lstWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
				End If
				' ORDER BY is appended only after the WHERE clause is complete because SQL
				' requires it last; one parameter @fldSaleID and "[fldSaleProductID]" give "...
				' WHERE [fldSaleID] = @fldSaleID ORDER BY [fldSaleProductID]".
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Create Command
				Using scnConnection As New SqlConnection(g_strConnectionString)
					scnConnection.Open()
					Using cmdCommand As New SqlCommand(strSQL, scnConnection)
						cmdCommand.CommandTimeout = 60
						' Add the parameters
						cmdCommand.Parameters.AddRange(aspParams)

						Using daAdapter As New SqlDataAdapter(cmdCommand)
							dt = New clsDtSalesProducts
							daAdapter.Fill(dt)
						End Using
					End Using
					scnConnection.Close()
				End Using
			Catch exTE As Threading.ThreadAbortException
				tiMe.Exception(exTE)
				Throw ' Don't raise a new error when the thread abort error occurs ("Response.End" which causes the thread to be aborted)
			Catch ex As Exception
				tiMe.Exception(ex)
				Throw New ApplicationException("clsDbSalesProducts.GetDataTable: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)
			End Try
			' Return function value
			Return dt
		End Using
	End Function

	''' <summary>
	''' Returns all matching rows, using LIKE for string values and = for others, with the same
	''' naming rule and the same absence of ORDER BY as GetDataRowLike.
	''' </summary>
	Friend Shared Function GetDataTableLike(ParamArray aspParams() As SqlParameter) As clsDtSalesProducts
		Using tiMe As New TraceObject
			' Setup return value
			Dim dt As clsDtSalesProducts
			Try
				Dim strSQL As String
				Dim spParam As SqlParameter

				Dim lstWhere As New List(Of String)
				strSQL = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' Same type test as in GetDataRowLike: only a String value turns the predicate
					' into LIKE.
					If TypeOf spParam.Value Is String Then
						lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If lstWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
				End If

				' Create Command
				Using scnConnection As New SqlConnection(g_strConnectionString)
					scnConnection.Open()
					Using cmdCommand As New SqlCommand(strSQL, scnConnection)
						cmdCommand.CommandTimeout = 60
						' Add the parameters
						cmdCommand.Parameters.AddRange(aspParams)

						Using daAdapter As New SqlDataAdapter(cmdCommand)
							dt = New clsDtSalesProducts
							daAdapter.Fill(dt)
						End Using
					End Using
					scnConnection.Close()
				End Using
			Catch exTE As Threading.ThreadAbortException
				tiMe.Exception(exTE)
				Throw ' Don't raise a new error when the thread abort error occurs ("Response.End" which causes the thread to be aborted)
			Catch ex As Exception
				tiMe.Exception(ex)
				Throw New ApplicationException("clsDbSalesProducts.GetDataTable: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)
			End Try
			' Return function value
			Return dt
		End Using
	End Function

	''' <summary>
	''' Combines the LIKE filtering of GetDataTableLike with the sort text of GetDataTableSort.
	''' </summary>
	Friend Shared Function GetDataTableLikeSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDtSalesProducts
		Using tiMe As New TraceObject
			' Setup return value
			Dim dt As clsDtSalesProducts
			Try
				Dim strSQL As String
				Dim spParam As SqlParameter

				Dim lstWhere As New List(Of String)
				strSQL = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					If TypeOf spParam.Value Is String Then
						lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If lstWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
				End If
				' The sort text follows the finished WHERE clause; an empty or Nothing strOrderBy
				' falls back to "(SELECT NULL)".
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Create Command
				Using scnConnection As New SqlConnection(g_strConnectionString)
					scnConnection.Open()
					Using cmdCommand As New SqlCommand(strSQL, scnConnection)
						cmdCommand.CommandTimeout = 60
						' Add the parameters
						cmdCommand.Parameters.AddRange(aspParams)

						Using daAdapter As New SqlDataAdapter(cmdCommand)
							dt = New clsDtSalesProducts
							daAdapter.Fill(dt)
						End Using
					End Using
					scnConnection.Close()
				End Using
			Catch exTE As Threading.ThreadAbortException
				tiMe.Exception(exTE)
				Throw ' Don't raise a new error when the thread abort error occurs ("Response.End" which causes the thread to be aborted)
			Catch ex As Exception
				tiMe.Exception(ex)
				Throw New ApplicationException("clsDbSalesProducts.GetDataTable: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)
			End Try
			' Return function value
			Return dt
		End Using
	End Function

#End Region

	''' <summary>
	''' Key lookup like GetDataRow, but it returns the whole typed table instead of one row, so a
	''' miss gives an empty table rather than Nothing.
	''' </summary>
	Friend Shared Function GetDataTable(lngfldSaleID As Long, intfldSaleProductID As Integer) As clsDtSalesProducts
		Using tiMe As New TraceObject
			' Setup return value
			Dim dt As clsDtSalesProducts
			Try

				Dim strSQL As String = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts] WHERE [fldSaleID] = @fldSaleID AND [fldSaleProductID] = @fldSaleProductID"
				' Create Command
				Using scnConnection As New SqlConnection(g_strConnectionString)
					scnConnection.Open()
					Using cmdCommand As New SqlCommand(strSQL, scnConnection)
						cmdCommand.CommandTimeout = 60
						' Add the parameters
						cmdCommand.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
						' The names passed here must match the placeholders in strSQL exactly; the
						' Long and Integer map to bigint and int.
						cmdCommand.Parameters.AddWithValue("@fldSaleProductID", intfldSaleProductID)
						' Execute the query
						Using daAdapter As New SqlDataAdapter(cmdCommand)
							dt = New clsDtSalesProducts
							daAdapter.Fill(dt)
						End Using
					End Using
					scnConnection.Close()
				End Using
			Catch exTE As Threading.ThreadAbortException
				tiMe.Exception(exTE)
				Throw ' Don't raise a new error when the thread abort error occurs ("Response.End" which causes the thread to be aborted)
			Catch ex As Exception
				tiMe.Exception(ex)
				Throw New ApplicationException("clsDbSalesProducts.GetDataTable: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)
			End Try
			' Return function value
			Return dt
		End Using
	End Function

	''' <summary>
	''' Same key lookup with strOrderBy appended after the fixed WHERE; the sort text joins the SQL
	''' as written, while the two key values go in as parameters.
	''' </summary>
	Friend Shared Function GetDataTableSort(strOrderBy As String, lngfldSaleID As Long, intfldSaleProductID As Integer) As clsDtSalesProducts
		Using tiMe As New TraceObject
			' Setup return value
			Dim dt As clsDtSalesProducts
			Try

				Dim strSQL As String = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts] WHERE [fldSaleID] = @fldSaleID AND [fldSaleProductID] = @fldSaleProductID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				' Create Command
				Using scnConnection As New SqlConnection(g_strConnectionString)
					scnConnection.Open()
					Using cmdCommand As New SqlCommand(strSQL, scnConnection)
						cmdCommand.CommandTimeout = 60
						' Add the parameters
						cmdCommand.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
						cmdCommand.Parameters.AddWithValue("@fldSaleProductID", intfldSaleProductID)
						' Execute the query
						Using daAdapter As New SqlDataAdapter(cmdCommand)
							dt = New clsDtSalesProducts
							daAdapter.Fill(dt)
						End Using
					End Using
					scnConnection.Close()
				End Using
			Catch exTE As Threading.ThreadAbortException
				tiMe.Exception(exTE)
				Throw ' Don't raise a new error when the thread abort error occurs ("Response.End" which causes the thread to be aborted)
			Catch ex As Exception
				tiMe.Exception(ex)
				Throw New ApplicationException("clsDbSalesProducts.GetDataTable: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)
			End Try
			' Return function value
			Return dt
		End Using
	End Function

#End Region

#End Region
End Class
