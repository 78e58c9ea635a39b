' Reads rows of the PRODUCT table. Five shared functions each build a SELECT over the same column
' list, run it on the caller's connection and transaction with a 5-second timeout, and fill a
' clsDtPRODUCT. Filters come from SqlParameters: each parameter's name, without the '@', becomes
' the column it is compared against. The sorted variants append the caller's order text after
' checking it against g_strOrderByListPattern, which these methods only read. Every failure is
' handed to the TraceObject before being rethrown, and any failure other than a thread abort is
' wrapped in ApplicationException.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports System.Threading

Partial Public NotInheritable Class clsDbPRODUCT

#Region "Methods"
#Region "GetDataRowLike"

#Region "GetDataRowLike ByParams"
	''' <summary>
	''' Finds one PRODUCT row matching every supplied parameter and returns Nothing when none
	''' matches. String values are matched with LIKE and all other values with equality. Each
	''' parameter both names the column and supplies the bound value, so its name must equal a
	''' PRODUCT column; a name that does not fails at the server and comes back wrapped below. With
	''' no parameters the query has no WHERE, so the first row the server returns from the whole
	''' table comes back.
	''' </summary>
	Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDbPRODUCT.clsDrPRODUCT
		' The TraceObject lives for the whole call and is disposed on every exit path, including
		' the rethrows below; each catch passes it the exception before rethrowing.
		Using tmr As New TraceObject()
			' Stays Nothing unless the fill yields at least one row, which is how callers tell
			' "not found" from a match.
			Dim drTemp As clsDbPRODUCT.clsDrPRODUCT = Nothing

			Try
				'note: requires Imports System.Collections.Generic
				Dim liWhereClauses As New List(Of String)

				' The same column list appears in all five queries in this file, and each result
				' is filled into clsDtPRODUCT, so a column added or renamed has to be changed in
				' every one of these strings to keep the results in step.
				Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT]"

				' The order of the parameters sets only the order of the clauses; they are all
				' joined with AND, so a row must satisfy every one.
				For Each spParam As SqlParameter In aspParams
					' This check runs before any SQL is sent. Because it is raised inside the Try,
					' the caller receives it wrapped by the general catch below, with the
					' retrieval message as a prefix.
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

					' Only the runtime type of the value picks the operator, so a DBNull or
					' numeric value takes the '=' branch, and a DBNull compared with '=' matches
					' no row under default ANSI null handling.
					If TypeOf (spParam.Value) Is String Then
						' For example, "@fldProductDescription" with value "Beef%" yields
						' "[fldProductDescription] LIKE @fldProductDescription". Wildcard
						' characters in the value (%, _ and [ ]) act as patterns, and a value
						' without them behaves as an exact match. Trim strips '@' from both ends
						' of the name.
						liWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						' For example, "@fldSpecieCode" holding 3 yields "[fldSpecieCode] =
						' @fldSpecieCode".
						liWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next

				' With two parameters the SQL ends "FROM [PRODUCT] WHERE [a] LIKE @a AND [b] =
				' @b"; with no clauses the WHERE is left out entirely.
				If liWhereClauses.Count > 0 Then strSQL &= " WHERE " & Join(liWhereClauses.ToArray, " AND ")

				' The command carries the caller's transaction. SqlClient refuses to run a command
				' on a connection with a pending local transaction unless the command is enlisted
				' in it, and enlisted reads see that transaction's own uncommitted changes.
				Using sdaAdapter As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					' The timeout is in seconds: a query running longer than 5 seconds fails and
					' reaches the caller wrapped in ApplicationException.
					sdaAdapter.CommandTimeout = 5
					' These are the same parameter objects that produced the WHERE text, so the
					' names in the SQL and in the collection always agree. A SqlParameter can
					' belong to only one parameter collection at a time, so objects still attached
					' to another command cause an error here.
					sdaAdapter.Parameters.AddRange(aspParams)

					' Fill opens the connection if it is closed and closes it again afterwards;
					' when a transaction is live, the connection is already open and stays open.
					Using sdaData As New SqlClient.SqlDataAdapter(sdaAdapter)
						Using dtData As New clsDbPRODUCT.clsDtPRODUCT
							sdaData.Fill(dtData)

							If dtData.Rows.Count > 0 Then
								' Only the first row is kept. With no ORDER BY, which of several
								' matches that is depends on the server.
								drTemp = dtData.Rows(0)
							End If
						End Using
					End Using
				End Using
			Catch ex As ThreadAbortException
				' A thread abort is logged and rethrown with its own type instead of being
				' wrapped, so the runtime and callers still see it as an abort.
				tmr.Exception(ex)
				Throw
			Catch ex As Exception
				' Every other failure, including the '@' check above, is logged and rethrown as
				' ApplicationException. Its message is the prefix followed by the original
				' message, and the original is kept as InnerException.
				tmr.Exception(ex)
				Throw New ApplicationException("clsDbPRODUCT.GetDataRow: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
			End Try

			' This line is reached only when no exception occurred, so Nothing here always means
			' no row matched.
			Return drTemp
		End Using
	End Function
#End Region

#End Region
#Region "GetDataRow"

	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal strfldProductCode As String) As clsDbPRODUCT.clsDrPRODUCT
		Using tmr As New TraceObject()
			Dim drTemp As clsDbPRODUCT.clsDrPRODUCT = Nothing

			Try
				' The comparison is equality, not LIKE, so a code containing % or _ is compared
				' literally.
				Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT] WHERE [fldProductCode] = @fldProductCode"

				Using sdaAdapter As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					sdaAdapter.CommandTimeout = 5
					' AddWithValue infers the SQL type from the .NET String, so the code is sent
					' to the server as a Unicode string parameter.
					sdaAdapter.Parameters.AddWithValue("@fldProductCode", strfldProductCode)

					Using sdaData As New SqlClient.SqlDataAdapter(sdaAdapter)
						Using dtData As New clsDbPRODUCT.clsDtPRODUCT
							sdaData.Fill(dtData)

							If dtData.Rows.Count > 0 Then
								' If several rows share the code, only the first one the server
								' returns is kept.
								drTemp = dtData.Rows(0)
							End If
						End Using
					End Using
				End Using
			Catch ex As ThreadAbortException
				tmr.Exception(ex)
				' The abort is rethrown unwrapped, as in GetDataRowLike.
				Throw
			Catch ex As Exception
				tmr.Exception(ex)
				Throw New ApplicationException("clsDbPRODUCT.GetDataRow: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
			End Try

			' Nothing means no product with that code is visible within this connection and
			' transaction.
			Return drTemp
		End Using
	End Function
#End Region

#Region "GetDataTable"

#Region "GetDataTable All"

	''' <summary>
	''' Returns every PRODUCT row, unfiltered and unsorted, in a new clsDtPRODUCT that the caller
	''' owns. When PRODUCT has no rows, the result is an empty table, not Nothing.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDbPRODUCT.clsDtPRODUCT
		Using tmr As New TraceObject()
			' Declared without a value: every path either assigns it before Fill or leaves through
			' an exception, so the Return never sees it unset.
			Dim dtData As clsDbPRODUCT.clsDtPRODUCT

			Try
				Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT]"

				Using sdaAdapter As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					' The whole table must arrive within the 5-second limit; a slower read fails
					' and comes back wrapped.
					sdaAdapter.CommandTimeout = 5

					Using sdaData As New SqlClient.SqlDataAdapter(sdaAdapter)
						' The table is created inside the adapter's Using but is not itself in a
						' Using, because it is handed back to the caller.
						dtData = New clsDbPRODUCT.clsDtPRODUCT
						sdaData.Fill(dtData)
					End Using
				End Using
			Catch ex As ThreadAbortException
				tmr.Exception(ex)
				Throw
			Catch ex As Exception
				tmr.Exception(ex)
				' The wrapped message keeps the original error text, and the original exception
				' stays available as InnerException.
				Throw New ApplicationException("clsDbPRODUCT.GetDataTable: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
			End Try

			Return dtData
		End Using
	End Function
#End Region
#Region "GetDataTable All Sorted"

	''' <summary>
	''' Works like GetDataTable but appends the caller's ORDER BY text. That text is concatenated
	''' into the SQL, not bound as a parameter, so the pattern check below is the only thing
	''' limiting it to a column list.
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDbPRODUCT.clsDtPRODUCT
		Using tmr As New TraceObject()
			Dim dtData As clsDbPRODUCT.clsDtPRODUCT

			Try
				' Only a comma-separated list of column names, each plain or bracketed, optionally
				' dotted and followed by ASC or DESC, passes this check. For example,
				' "[fldProductDescription] DESC, fldProductCode" is accepted, while
				' "fldProductPrice-1", any expression with parentheses and further words are rejected.
				If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid sort expression: " & strOrderBy)

				' A Nothing order skips the check above but leaves "ORDER BY " with nothing after
				' it, which the server rejects, and that error returns wrapped. Callers therefore
				' have to pass a column list.
				Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT] ORDER BY " & strOrderBy

				Using sdaAdapter As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					sdaAdapter.CommandTimeout = 5

					Using sdaData As New SqlClient.SqlDataAdapter(sdaAdapter)
						dtData = New clsDbPRODUCT.clsDtPRODUCT
						' Rows arrive in the checked order, and the DataTable keeps that order in
						' its Rows collection.
						sdaData.Fill(dtData)
					End Using
				End Using
			Catch ex As ThreadAbortException
				tmr.Exception(ex)
				Throw
			Catch ex As Exception
				tmr.Exception(ex)
				Throw New ApplicationException("clsDbPRODUCT.GetDataTable: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
			End Try

			Return dtData
		End Using
	End Function
#End Region

#Region "GetDataTable ByParams"
	''' <summary>
	''' Returns every PRODUCT row that equals all the supplied parameters. Unlike GetDataRowLike,
	''' string values also use '=', so wildcard characters are compared literally. With no
	''' parameters the result is the whole table, the same as the overload without parameters.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDbPRODUCT.clsDtPRODUCT
		Using tmr As New TraceObject()
			Dim dtData As clsDbPRODUCT.clsDtPRODUCT

			Try
				'note: requires Imports System.Collections.Generic
				Dim liWhereClauses As New List(Of String)

				Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT]"

				For Each spParam As SqlParameter In aspParams
					' The same '@' rule as in GetDataRowLike applies, and a failure here is
					' likewise wrapped by the general catch.
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' For example, "@fldProductActive" = True and "@fldSpecieCode" = 3 give "WHERE
					' [fldProductActive] = @fldProductActive AND [fldSpecieCode] =
					' @fldSpecieCode". A DBNull value becomes a comparison with NULL, which
					' matches no rows under default ANSI null handling.
					liWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next

				If liWhereClauses.Count > 0 Then strSQL &= " WHERE " & Join(liWhereClauses.ToArray, " AND ")

				Using sdaAdapter As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					sdaAdapter.CommandTimeout = 5
					' The parameters bound here carry the values for the names written into the
					' WHERE text above, one per clause.
					sdaAdapter.Parameters.AddRange(aspParams)

					Using sdaData As New SqlClient.SqlDataAdapter(sdaAdapter)
						dtData = New clsDbPRODUCT.clsDtPRODUCT
						' The table can be empty but is never Nothing on success.
						sdaData.Fill(dtData)
					End Using
				End Using
			Catch ex As ThreadAbortException
				tmr.Exception(ex)
				Throw
			Catch ex As Exception
				tmr.Exception(ex)
				Throw New ApplicationException("clsDbPRODUCT.GetDataTable: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
			End Try

			Return dtData
		End Using
	End Function
#End Region
#Region "GetDataTable ByParams Sorted"
	''' <summary>
	''' Combines the two earlier features: it filters with '=' clauses built from the parameters, as
	''' GetDataTable does, and then sorts by strOrderBy after the same pattern check.
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDbPRODUCT.clsDtPRODUCT
		Using tmr As New TraceObject()
			Dim dtData As clsDbPRODUCT.clsDtPRODUCT

			Try
				'note: requires Imports System.Collections.Generic
				Dim liWhereClauses As New List(Of String)

				Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT]"

				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					liWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next

				If liWhereClauses.Count > 0 Then strSQL &= " WHERE " & Join(liWhereClauses.ToArray, " AND ")
				' The sort text is checked after the WHERE text is built but before any command
				' exists, so a rejected order never reaches the server. Like every other error, it
				' comes back wrapped by the general catch.
				If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
				' ORDER BY must follow WHERE in SQL, so it is appended last. For example, one
				' parameter and the order "fldProductDescription DESC" give "WHERE [fldSpecieCode]
				' = @fldSpecieCode ORDER BY fldProductDescription DESC". As in GetDataTableSort, a
				' Nothing order leaves the clause empty.
				strSQL &= " ORDER BY " & strOrderBy

				Using sdaAdapter As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					sdaAdapter.CommandTimeout = 5
					' Only the filter values are bound; the ORDER BY text was checked above and is
					' not a parameter.
					sdaAdapter.Parameters.AddRange(aspParams)

					Using sdaData As New SqlClient.SqlDataAdapter(sdaAdapter)
						dtData = New clsDbPRODUCT.clsDtPRODUCT
						' Rows arrive already filtered and sorted, so the caller needs no further
						' DataView sort.
						sdaData.Fill(dtData)
					End Using
				End Using
			Catch ex As ThreadAbortException
				tmr.Exception(ex)
				Throw
			Catch ex As Exception
				tmr.Exception(ex)
				' The caller sees the retrieval prefix followed by the original message, whether
				' the failure came from the '@' check, the sort check or the server.
				Throw New ApplicationException("clsDbPRODUCT.GetDataTable: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
			End Try

			Return dtData
		End Using
	End Function
#End Region

#End Region
#End Region

End Class
