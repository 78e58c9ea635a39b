' Reads and deletes rows of the SalesProducts table, and finds a row in a typed table already
' loaded in memory. The Fill variants build one SELECT over a fixed column list. They turn each
' SqlParameter name into an equality or LIKE test, join the tests with AND and load the result
' into the dataset's SalesProducts table; the Sort variants also append an ORDER BY. The Delete
' variants build the same kind of WHERE clause and run it either on a connection they open from
' g_strConnectionString or on a caller's connection and optional transaction. Failures are logged
' through a TraceObject and rethrown wrapped in ApplicationException, except ThreadAbortException,
' which is rethrown as is.
Option Explicit On
Imports System.Data.SqlClient

Imports GalneVan.modGlobals
Imports System.Windows.Forms

Partial Public NotInheritable Class clsDbSalesProducts
	' Populates the specified dataset by performing a SELECT query against the physical database
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, _
			ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
		' The TraceObject lives for the whole call so the catch blocks below can record a failure
		' on it before rethrowing.
		Using tcTrace As TraceObject = New TraceObject
			Try
				Dim strSql As String
				Dim aspParam As SqlParameter
				Dim aslWhere As New List(Of String)

				' Build SQL string
				strSql = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], " & _
						"[fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], " & _
						"[fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], " & _
						"[fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], " & _
						"[fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], " & _
						"[ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], " & _
						"[PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"

				' Each parameter's name doubles as the column name: "@fldSaleID" becomes the test
				' "[fldSaleID] = @fldSaleID", so names must match SalesProducts columns exactly.
				' Trim removes '@' from both ends of the name. With no parameters no WHERE is
				' added and every row of the table is read.
				For Each aspParam In aspParams
					' The check runs before any SQL is sent, so a badly named parameter fails here
					' rather than as a server error; the general catch below then wraps this
					' exception like any other.
					If Not aspParam.ParameterName.StartsWith("@") Then _
							Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					aslWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
				Next
				' Join puts AND between the tests, so two parameters give "WHERE [fldSaleID] =
				' @fldSaleID AND [fldSaleProductID] = @fldSaleProductID".
				If aslWhere.Count > 0 Then strSql &= " WHERE " & Join(aslWhere.ToArray(), " AND ")

				' Execute query
				Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
					' Timeout is in seconds; when it elapses the resulting SqlException is wrapped
					' by the catch below. A transaction passed in must belong to scConnection.
					scmCommand.CommandTimeout = 60
					' The caller's parameter objects are added as they are, so their values and
					' declared types reach the server unchanged. A SqlParameter still held by
					' another command's collection cannot be added, and AddRange throws.
					scmCommand.Parameters.AddRange(aspParams)

					Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
						' Rows go into the dataset table named SalesProducts, which Fill creates
						' if it is missing. If scConnection is closed the adapter opens and closes
						' it around the read; an open connection is left open.
						sdaDataAdapter.Fill(dsDataSet, "SalesProducts")
					End Using
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				' Logged and rethrown with Throw so the abort keeps its own type and stack instead
				' of being wrapped like other errors.
				tcTrace.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				tcTrace.Exception(ex)
				' Wrapping keeps the original exception as InnerException while adding the table
				' name to the message.
				Throw New ApplicationException("clsDbSalesProducts.Fill: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)
			End try
		End Using
	End Sub

	' Populates the specified dataset by performing a SELECT query against the physical database
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, _
			ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
		' WHERE building is the same as in Fill; only the ORDER BY step that follows it differs.
		Using tcTrace As TraceObject = New TraceObject
			Try
				Dim strSql As String
				Dim aspParam As SqlParameter
				Dim aslWhere As New List(Of String)

				' Build SQL string
				strSql = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], " & _
						"[fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], " & _
						"[fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], " & _
						"[fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], " & _
						"[fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], " & _
						"[ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], " & _
						"[PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"

				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then _
							Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					aslWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
				Next
				' After the WHERE clause an ORDER BY is always appended. When strOrderBy is
				' Nothing or empty, ORDER BY (SELECT NULL) satisfies the syntax but sets no order,
				' so rows arrive in whatever order the server chooses.
				If aslWhere.Count > 0 Then strSql &= " WHERE " & Join(aslWhere.ToArray(), " AND ")
				' strOrderBy must be an ORDER BY list such as "[fldSaleProductID] DESC".
				strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)	' WARNING: Subject to SQL Injection if orderBy comes from user input!

				' Execute query
				Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
					scmCommand.CommandTimeout = 60
					scmCommand.Parameters.AddRange(aspParams)

					Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
						sdaDataAdapter.Fill(dsDataSet, "SalesProducts")
					End Using
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				tcTrace.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				tcTrace.Exception(ex)
				Throw New ApplicationException("clsDbSalesProducts.Fill: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)
			End try
		End Using
	End Sub

	' Populates the specified dataset by performing a SELECT query against the physical database
	Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, _
			ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
		Using tcTrace As TraceObject = New TraceObject
			Try
				Dim strSql As String
				Dim aspParam As SqlParameter
				Dim aslWhere As New List(Of String)

				' Build SQL string
				strSql = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], " & _
						"[fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], " & _
						"[fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], " & _
						"[fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], " & _
						"[fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], " & _
						"[ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], " & _
						"[PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"

				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then _
							Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					' String values are matched with LIKE, so the caller puts any % or _ wildcards
					' inside the value itself; for example "Milk%" matches values starting with
					' Milk. Every other type keeps the = test, and a DBNull value therefore
					' compares with = NULL, which matches no row.
					If TypeOf aspParam.Value Is String Then
						aslWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
					Else
						aslWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
					End If
				Next
				If aslWhere.Count > 0 Then strSql &= " WHERE " & Join(aslWhere.ToArray(), " AND ")

				' Execute query
				Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
					scmCommand.CommandTimeout = 60
					scmCommand.Parameters.AddRange(aspParams)

					Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
						sdaDataAdapter.Fill(dsDataSet, "SalesProducts")
					End Using
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				tcTrace.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				tcTrace.Exception(ex)
				Throw New ApplicationException("clsDbSalesProducts.Fill: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)
			End try
		End Using
	End Sub

	' Populates the specified dataset by performing a SELECT query against the physical database
	Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, _
			ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
		Using tcTrace As TraceObject = New TraceObject
			Try
				Dim strSql As String
				Dim aspParam As SqlParameter
				Dim aslWhere As New List(Of String)

				' Build SQL string
				strSql = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], " & _
						"[fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], " & _
						"[fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], " & _
						"[fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], " & _
						"[fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], " & _
						"[ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], " & _
						"[PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"

				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then _
							Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					' The choice between LIKE and = is made per parameter from the runtime type of
					' Value, as in FillLike, so one call can mix both kinds of test.
					If TypeOf aspParam.Value Is String Then
						aslWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
					Else
						aslWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
					End If
				Next
				' The ORDER BY goes after the whole WHERE clause, with the same (SELECT NULL)
				' fallback as FillSort.
				If aslWhere.Count > 0 Then strSql &= " WHERE " & Join(aslWhere.ToArray(), " AND ")
				' As in FillSort, strOrderBy must be an ORDER BY list.
				strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)	' WARNING: Subject to SQL Injection if orderBy comes from user input!

				' Execute query
				Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
					scmCommand.CommandTimeout = 60
					scmCommand.Parameters.AddRange(aspParams)

					Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
						sdaDataAdapter.Fill(dsDataSet, "SalesProducts")
					End Using
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				tcTrace.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				tcTrace.Exception(ex)
				Throw New ApplicationException("clsDbSalesProducts.Fill: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)
			End try
		End Using
	End Sub

	' Populates the specified dataset by performing a SELECT query against the physical database
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, _
			ByVal stTransaction As SqlTransaction, ByVal lngfldSaleID As Long, ByVal intfldSaleProductID As Integer)
		Using tcTrace As TraceObject = New TraceObject
			Try
				Dim strSql As String

				' Both key columns are fixed in the SQL text, so only rows matching this exact
				' fldSaleID and fldSaleProductID pair are read.
				strSql = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], " & _
						"[fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], " & _
						"[fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], " & _
						"[fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], " & _
						"[fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], " & _
						"[ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], " & _
						"[PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]" & _
						" WHERE [fldSaleID] = @fldSaleID AND [fldSaleProductID] = @fldSaleProductID"
				' Execute query
				Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
					scmCommand.CommandTimeout = 60
					' AddWithValue infers the SQL type from the .NET type: Long gives bigint and
					' Integer gives int.
					scmCommand.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
					scmCommand.Parameters.AddWithValue("@fldSaleProductID", intfldSaleProductID)

					Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
						sdaDataAdapter.Fill(dsDataSet, "SalesProducts")
					End Using
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				tcTrace.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				tcTrace.Exception(ex)
				Throw New ApplicationException("clsDbSalesProducts.Fill: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)
			End try
		End Using
	End Sub

	''' <summary>
	''' Runs on its own connection built from g_strConnectionString with no transaction. The delete
	''' takes effect at once and cannot be rolled back together with any work the caller has in
	''' progress.
	''' </summary>
	Friend Shared Sub Delete(ByVal lngfldSaleID As Long, ByVal intfldSaleProductID As Integer)
		Using tcTrace As TraceObject = New TraceObject
			Try
				Dim strSql As String

				strSql = "DELETE FROM [SalesProducts] WHERE [fldSaleID] = @fldSaleID AND [fldSaleProductID] = @fldSaleProductID"
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					' Execute query
					Using scmCommand As New SqlCommand(strSql, scConnection)
						scmCommand.CommandTimeout = 60
						scmCommand.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
						scmCommand.Parameters.AddWithValue("@fldSaleProductID", intfldSaleProductID)
						' The affected-row count from ExecuteNonQuery is discarded, so deleting a
						' key that does not exist completes without error.
						scmCommand.ExecuteNonQuery()
					End Using

					scConnection.Close()
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				tcTrace.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				tcTrace.Exception(ex)
				Throw New ApplicationException("clsDbSalesProducts.Delete: Error deleting data from table ""SalesProducts"": " & ex.Message, ex)
			End try
		End Using
	End Sub

	''' <summary>
	''' Builds the WHERE clause from parameter names exactly as Fill does. With no parameters the
	''' statement has no WHERE and removes every row in SalesProducts.
	''' </summary>
	Friend Shared Sub Delete(ByVal ParamArray aspParams() As SqlParameter)
		Using tcTrace As TraceObject = New TraceObject
			Try
				Dim strSql As String
				Dim aspParam As SqlParameter
				Dim aslWhere As New List(Of String)

				strSql = "DELETE FROM [SalesProducts]"
				Using scConnection As New SqlConnection(g_strConnectionString)
					' The connection is opened before the names are checked, so a name without '@'
					' still opens a connection, which the Using block disposes as the exception
					' leaves.
					scConnection.Open()

					For Each aspParam In aspParams
						If Not aspParam.ParameterName.StartsWith("@") Then _
								Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
						aslWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
					Next
					If aslWhere.Count > 0 Then strSql &= " WHERE " & Join(aslWhere.ToArray(), " AND ")

					' Execute query
					Using scmCommand As New SqlCommand(strSql, scConnection)
						scmCommand.CommandTimeout = 60
						scmCommand.Parameters.AddRange(aspParams)
						' Every row matching all the tests is deleted, not just the first.
						scmCommand.ExecuteNonQuery()
					End Using

					scConnection.Close()
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				tcTrace.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				tcTrace.Exception(ex)
				Throw New ApplicationException("clsDbSalesProducts.Delete: Error deleting data from table ""SalesProducts"": " & ex.Message, ex)
			End try
		End Using
	End Sub

	''' <summary>
	''' Uses the caller's connection, which must already be open because ExecuteNonQuery does not
	''' open it; it is left open afterwards. The command has no transaction, so on a connection with
	''' a pending local transaction ExecuteNonQuery throws, and the overload taking stTransaction
	''' applies there.
	''' </summary>
	Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal lngfldSaleID As Long, ByVal intfldSaleProductID As Integer)
		Using tcTrace As TraceObject = New TraceObject
			Try
				Dim strSql As String

				strSql = "DELETE FROM [SalesProducts] WHERE [fldSaleID] = @fldSaleID AND [fldSaleProductID] = @fldSaleProductID"
				' Execute query
				Using scmCommand As New SqlCommand(strSql, scConnection)
					scmCommand.CommandTimeout = 60
					scmCommand.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
					scmCommand.Parameters.AddWithValue("@fldSaleProductID", intfldSaleProductID)
					scmCommand.ExecuteNonQuery()
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				tcTrace.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				tcTrace.Exception(ex)
				Throw New ApplicationException("clsDbSalesProducts.Delete: Error deleting data from table ""SalesProducts"": " & ex.Message, ex)
			End try
		End Using
	End Sub

	''' <summary>
	''' Applies the caller-connection rules of the previous overload to a WHERE clause built from
	''' the parameter names; an empty parameter list deletes every row.
	''' </summary>
	Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
		Using tcTrace As TraceObject = New TraceObject
			Try
				Dim strSql As String
				Dim aspParam As SqlParameter
				Dim aslWhere As New List(Of String)

				strSql = "DELETE FROM [SalesProducts]"
				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then _
							Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					aslWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
				Next
				If aslWhere.Count > 0 Then strSql &= " WHERE " & Join(aslWhere.ToArray(), " AND ")

				' Execute query
				Using scmCommand As New SqlCommand(strSql, scConnection)
					scmCommand.CommandTimeout = 60
					scmCommand.Parameters.AddRange(aspParams)
					scmCommand.ExecuteNonQuery()
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				tcTrace.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				tcTrace.Exception(ex)
				Throw New ApplicationException("clsDbSalesProducts.Delete: Error deleting data from table ""SalesProducts"": " & ex.Message, ex)
			End try
		End Using
	End Sub

	''' <summary>
	''' The command joins stTransaction, so the delete commits or rolls back with the caller's other
	''' work; the transaction must belong to scConnection.
	''' </summary>
	Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, _
			ByVal lngfldSaleID As Long, ByVal intfldSaleProductID As Integer)
		Using tcTrace As TraceObject = New TraceObject
			Try
				Dim strSql As String

				strSql = "DELETE FROM [SalesProducts] WHERE [fldSaleID] = @fldSaleID AND [fldSaleProductID] = @fldSaleProductID"
				' Execute query
				Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
					scmCommand.CommandTimeout = 60
					scmCommand.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
					scmCommand.Parameters.AddWithValue("@fldSaleProductID", intfldSaleProductID)
					scmCommand.ExecuteNonQuery()
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				tcTrace.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				tcTrace.Exception(ex)
				Throw New ApplicationException("clsDbSalesProducts.Delete: Error deleting data from table ""SalesProducts"": " & ex.Message, ex)
			End try
		End Using
	End Sub

	''' <summary>
	''' Builds the WHERE clause from the parameters and runs inside the caller's transaction. As
	''' elsewhere, no parameters means no WHERE, and all rows go when the transaction commits.
	''' </summary>
	Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, _
			ByVal ParamArray aspParams() As SqlParameter)
		Using tcTrace As TraceObject = New TraceObject
			Try
				Dim strSql As String
				Dim aspParam As SqlParameter
				Dim aslWhere As New List(Of String)

				strSql = "DELETE FROM [SalesProducts]"
				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then _
							Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					aslWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
				Next
				If aslWhere.Count > 0 Then strSql &= " WHERE " & Join(aslWhere.ToArray(), " AND ")

				' Execute query
				Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
					scmCommand.CommandTimeout = 60
					scmCommand.Parameters.AddRange(aspParams)
					' Nothing here commits or rolls back stTransaction, so after a wrapped failure
					' the caller decides what happens to the transaction.
					scmCommand.ExecuteNonQuery()
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				tcTrace.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				tcTrace.Exception(ex)
				Throw New ApplicationException("clsDbSalesProducts.Delete: Error deleting data from table ""SalesProducts"": " & ex.Message, ex)
			End try
		End Using
	End Sub

    ' Lookup data row from dataset filtering by key.
    Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDbSalesProducts.clsDtSalesProducts, ByVal ParamArray aspParams() As SqlParameter) As clsDrSalesProducts
        ' Works on rows already in memory rather than on the database. Each parameter becomes a
        ' term of a DataTable filter expression, the terms are joined with AND, and the first
        ' matching row is returned, or Nothing if none match.
        Using clTrace As TraceObject = New TraceObject
            Dim aspParam As SqlParameter
            Dim drdrRows() As clsDrSalesProducts
            Dim aslWhere As New List(Of String)

            Try
                ' Unlike in the SQL methods, values are written into the expression text, so each
                ' type needs its own literal form. Substring(1) drops only the leading '@'.
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then _
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    ' String is tested before IsNumeric, so a value such as "123" stays a quoted
                    ' string. Doubling single quotes stops a value like 12' cable from ending the
                    ' literal early, giving fldSaleProductDescription = '12'' cable'.
                    If TypeOf aspParam.Value Is String Then
                        aslWhere.Add(aspParam.ParameterName.Substring(1) & " = '" & CStr(aspParam.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf aspParam.Value Is Boolean Then
                        ' CStr gives True or False, which the filter parser reads as Boolean
                        ' literals.
                        aslWhere.Add(aspParam.ParameterName.Substring(1) & " = " & CStr(CBool(aspParam.Value)))
                    ElseIf TypeOf aspParam.Value Is Date Then
                        ' Dates are written between # signs with invariant culture, so the
                        ' month/day order and separators do not follow the machine's regional
                        ' settings.
                        aslWhere.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, aspParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", aspParam.Value))
                    ElseIf IsNumeric(aspParam.Value) Then
                        ' Invariant culture keeps '.' as the decimal separator; @fldSaleID with
                        ' value 42 gives the term fldSaleID = 42.
                        aslWhere.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, aspParam.ParameterName.Substring(1) & " = {0}", aspParam.Value))
                    ElseIf TypeOf aspParam.Value Is Guid Then
                        ' A Guid is compared through its string form in quotes.
                        aslWhere.Add(aspParam.ParameterName.Substring(1) & " = '" & aspParam.Value.ToString() & "'")
                    Else
                        ' Any other type, including DBNull, is rejected here. A Nothing value
                        ' fails at GetType instead, and the catch below wraps both cases.
                        Throw New ApplicationException("Cannot select by data type '" & aspParam.Value.GetType().ToString() & "' on field [" & aspParam.ParameterName.Substring(1) & "]")
                    End If
                Next

                ' Lookup DataRow from Table filtering by key;
                drdrRows = CType(dtTable.Select(String.Join(" AND ", aslWhere.ToArray())), clsDrSalesProducts())

                ' With no parameters the joined filter is empty and Select returns all rows, so
                ' the table's first row comes back. When several rows match, only the first is
                ' used.
                If drdrRows Is Nothing OrElse drdrRows.Length = 0 Then
                    Return Nothing
                Else
                    Return drdrRows(0)
                End If
            Catch exThreadAbort As System.Threading.ThreadAbortException
                ' Rethrown without tracing, so an abort is not logged by this method.
                Throw
            Catch ex As Exception
                clTrace.Exception(ex)
                ' Other failures, including the type rejections above and filter syntax errors
                ' from Select, are logged and wrapped with the table name.
                Throw New ApplicationException("clsDbSalesProducts.LookupDataRowFromTable: Error filtering data in table ""SalesProducts"": " & ex.Message, ex)
            End try
        End Using
    End Function

End Class
