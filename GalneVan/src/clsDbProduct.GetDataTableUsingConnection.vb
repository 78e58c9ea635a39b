' Reads rows of the Product table over a caller-supplied SqlConnection and returns them as a
' clsDtProduct, or as a clsDsProduct for GetDataSet. Every method builds one SELECT over the same
' fixed column list, may add a WHERE clause and an ORDER BY, binds parameters, runs it with a
' 60-second timeout and fills a new result object through an SqlDataAdapter. The ParamArray
' methods turn each SqlParameter's name into a column condition joined with AND, while the
' product-code methods use a fixed WHERE on fldProductCode. No state is shared between calls; each
' call creates and disposes its own command and adapter inside a trace object, and every failure
' except a thread abort is rewrapped as an ApplicationException that keeps the original as its
' inner exception.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbProduct

#Region " Table Select "

	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtProduct
		' The trace object encloses the whole body, including the catch handlers, so it is still
		' alive when perf.Exception is called and is disposed only after the method returns or
		' throws.
		Using perf As modPerformance.TraceObject = New modPerformance.TraceObject
			Try
				Dim strSql As String
				Dim lstWhere As New List(Of String)

				' The same column list is repeated in every query of this class. A column added to
				' or removed from the SELECT has to be changed in each copy to keep the methods
				' returning the same shape.
				strSql = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"
				For Each param As System.Data.SqlClient.SqlParameter In aspParams
					' The name check runs inside the Try. This ApplicationException is therefore
					' caught by the general handler below and reaches the caller wrapped in a
					' second ApplicationException whose message adds the clsDbProduct prefix.
					If Not param.ParameterName.StartsWith("@") Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
					' Trim strips @ from both ends of the name to give the bracketed column, while
					' the placeholder keeps its @. For example, "@fldSpecieCode" becomes
					' "[fldSpecieCode] = @fldSpecieCode", so every parameter name must also be a
					' real column name.
					lstWhere.Add("[" & param.ParameterName.Trim({"@"c}) & "] = " & param.ParameterName)
				Next

				' An empty ParamArray leaves lstWhere empty, so no WHERE clause is written and the
				' whole table is read.
				If lstWhere.Count > 0 Then
					' Conditions are joined with AND, so @fldProductActive and @fldProductTypeID
					' produce WHERE [fldProductActive] = @fldProductActive AND [fldProductTypeID]
					' = @fldProductTypeID. OR conditions cannot be expressed through this method.
					strSql = strSql & " WHERE " & Join(lstWhere.ToArray, " AND ")
				End If

				' strOrderBy is appended as written, so it must be a valid ORDER BY
				' list such as "[fldProductDescription] DESC".
				strSql = strSql & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' The command uses the caller's connection. SqlDataAdapter.Fill opens a closed
				' connection and closes it again afterwards, and leaves an already open one open,
				' so callers may pass either state.
				Using scCmd As New SqlClient.SqlCommand(strSql, scConnection)
					' CommandTimeout is in seconds, which doubles the SqlCommand default of 30 for
					' these full-column reads.
					scCmd.CommandTimeout = 60
					' The caller's own SqlParameter objects are attached to this command. Their
					' names must match the placeholders generated above exactly, including the @.
					scCmd.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlClient.SqlDataAdapter(scCmd)
						Dim dtrReturn As New clsDtProduct
						' Fill loads every returned row into the new object. A query that matches
						' nothing yields an empty result rather than Nothing.
						sdaAdapter.Fill(dtrReturn)
						Return dtrReturn
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				' The abort is reported to the trace object and rethrown unchanged instead of
				' being wrapped. This handler has to stay ahead of the System.Exception handler,
				' which would otherwise catch it first.
				perf.Exception(ex)
				Throw

			Catch ex As System.Exception
				perf.Exception(ex)
				' Every other failure, including the missing-@ check above, becomes an
				' ApplicationException with the original kept as InnerException. The message reads
				' GetDataTable in each table-returning method, so the inner exception and stack
				' trace are what identify which variant failed.
				Throw New System.ApplicationException("clsDbProduct.GetDataTable: Error retrieving data from table ""Product"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	Friend Shared Function GetDataTableLike(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtProduct
		Using perf As modPerformance.TraceObject = New modPerformance.TraceObject
			Try
				Dim strSql As String
				Dim lstWhere As New List(Of String)

				strSql = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"
				For Each param As SqlClient.SqlParameter In aspParams
					If Not param.ParameterName.StartsWith("@") Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
					' The operator is chosen from the runtime type of Value, not from SqlDbType,
					' and only a .NET String selects LIKE. Nothing and DBNull.Value are not
					' Strings, so they take the equality branch.
					If TypeOf(param.Value) Is String Then
						' Every string value goes through LIKE, even one without % or _. Any % or
						' _ in the search text therefore acts as a wildcard; to match it
						' literally, the caller has to bracket it, as in [%].
						lstWhere.Add("[" & param.ParameterName.Trim({"@"c}) & "] LIKE " & param.ParameterName)
					Else
						' Numbers, Booleans, dates and other non-string values are compared for
						' exact equality.
						lstWhere.Add("[" & param.ParameterName.Trim({"@"c}) & "] = " & param.ParameterName)
					End If
				Next

				If lstWhere.Count > 0 Then
					strSql = strSql & " WHERE " & Join(lstWhere.ToArray, " AND ")
				End If

				Using scCmd As New SqlClient.SqlCommand(strSql, scConnection)
					scCmd.CommandTimeout = 60
					scCmd.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlClient.SqlDataAdapter(scCmd)
						Dim dtrReturn As New clsDtProduct
						sdaAdapter.Fill(dtrReturn)
						Return dtrReturn
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				perf.Exception(ex)
				Throw

			Catch ex As System.Exception
				perf.Exception(ex)
				Throw New System.ApplicationException("clsDbProduct.GetDataTable: Error retrieving data from table ""Product"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Combines GetDataTableLike's per-type choice of LIKE or = with GetDataTableSort's ORDER BY
	''' handling. For a given parameter set, the WHERE text is identical to what GetDataTableLike
	''' builds.
	''' </summary>
	Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtProduct
		Using perf As modPerformance.TraceObject = New modPerformance.TraceObject
			Try
				Dim strSql As String
				Dim lstWhere As New List(Of String)

				strSql = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"
				For Each param As SqlClient.SqlParameter In aspParams
					If Not param.ParameterName.StartsWith("@") Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
					If TypeOf(param.Value) Is String Then
						lstWhere.Add("[" & param.ParameterName.Trim({"@"c}) & "] LIKE " & param.ParameterName)
					Else
						lstWhere.Add("[" & param.ParameterName.Trim({"@"c}) & "] = " & param.ParameterName)
					End If
				Next

				If lstWhere.Count > 0 Then
					strSql = strSql & " WHERE " & Join(lstWhere.ToArray, " AND ")
				End If

				' When no sort is given, ORDER BY (SELECT NULL) keeps the statement valid after
				' the ORDER BY keyword while imposing no order. An empty strOrderBy thus returns
				' the same rows as GetDataTableLike, in no guaranteed order.
				strSql = strSql & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scCmd As New SqlClient.SqlCommand(strSql, scConnection)
					scCmd.CommandTimeout = 60
					scCmd.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlClient.SqlDataAdapter(scCmd)
						Dim dtrReturn As New clsDtProduct
						sdaAdapter.Fill(dtrReturn)
						Return dtrReturn
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				perf.Exception(ex)
				Throw

			Catch ex As System.Exception
				perf.Exception(ex)
				Throw New System.ApplicationException("clsDbProduct.GetDataTable: Error retrieving data from table ""Product"": " & ex.Message, ex)
			End Try
		End Using
	End Function

#Region " Primary Keys "

	''' <summary>
	''' Reads the row or rows whose fldProductCode equals the given code; a code that matches
	''' nothing returns an empty result. The WHERE clause is fixed in the SQL text, so only this one
	''' column can be filtered here.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection,  _
	 ByVal strfldProductCode As String) As clsDtProduct
		Using perf As modPerformance.TraceObject = New modPerformance.TraceObject
			Try
				Dim strSql As String

				' The SQL text has a single placeholder, and the name passed to AddWithValue below
				' must stay @fldProductCode to bind to it.
				strSql = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product] WHERE [fldProductCode] = @fldProductCode"
				Using scCmd As New SqlClient.SqlCommand(strSql, scConnection)
					scCmd.CommandTimeout = 60
					' AddWithValue infers the parameter type from the argument, so a String code
					' is sent as NVarChar.
					scCmd.Parameters.AddWithValue("@fldProductCode", strfldProductCode)
					Using sdaAdapter As New SqlClient.SqlDataAdapter(scCmd)
						Dim dtrReturn As New clsDtProduct
						' An empty result here means no product has this code. Callers that need
						' one row must check the row count themselves.
						sdaAdapter.Fill(dtrReturn)
						Return dtrReturn
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				perf.Exception(ex)
				Throw

			Catch ex As System.Exception
				perf.Exception(ex)
				' Failures are wrapped exactly as in the ParamArray methods, with the same
				' GetDataTable message prefix.
				Throw New System.ApplicationException("clsDbProduct.GetDataTable: Error retrieving data from table ""Product"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection,  _
	 ByVal strfldProductCode As String) As clsDtProduct
		Using perf As modPerformance.TraceObject = New modPerformance.TraceObject
			Try
				Dim strSql As String

				' Unlike the ParamArray overload, the ORDER BY is built into the same string as
				' the SELECT. Nothing or an empty strOrderBy still falls back to (SELECT NULL).
				strSql = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product] WHERE [fldProductCode] = @fldProductCode ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using scCmd As New SqlClient.SqlCommand(strSql, scConnection)
					scCmd.CommandTimeout = 60
					' The code is bound as the only parameter, so strOrderBy is the only caller
					' text that reaches the SQL string itself.
					scCmd.Parameters.AddWithValue("@fldProductCode", strfldProductCode)
					Using sdaAdapter As New SqlClient.SqlDataAdapter(scCmd)
						Dim dtrReturn As New clsDtProduct
						sdaAdapter.Fill(dtrReturn)
						Return dtrReturn
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				perf.Exception(ex)
				Throw

			Catch ex As System.Exception
				perf.Exception(ex)
				Throw New System.ApplicationException("clsDbProduct.GetDataTable: Error retrieving data from table ""Product"": " & ex.Message, ex)
			End Try
		End Using
	End Function

#End Region

#End Region

#Region " Data Set "

	''' <summary>
	''' Reads the whole table, with no filter and no ORDER BY, into a new clsDsProduct instead of a
	''' table object.
	''' </summary>
	Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection) As clsDsProduct
		Using perf As modPerformance.TraceObject = New modPerformance.TraceObject
			Try
				Dim strSql As String

				' With no WHERE clause, every row of Product comes back in one command, and the
				' 60-second timeout has to cover the entire read.
				strSql = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"
				Using scCmd As New SqlClient.SqlCommand(strSql, scConnection)
					scCmd.CommandTimeout = 60
					Using sdaAdapter As New SqlClient.SqlDataAdapter(scCmd)
						Dim dstReturn As New clsDsProduct
						' The name "Product" passed to Fill selects the DataSet table that
						' receives the rows. If clsDsProduct already has a table of that name it
						' is filled; otherwise Fill creates one.
						sdaAdapter.Fill(dstReturn, "Product")
						Return dstReturn
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				perf.Exception(ex)
				Throw

			Catch ex As System.Exception
				perf.Exception(ex)
				' Unlike the other methods, this error text names GetDataSet. It still keeps the
				' original exception as InnerException and records it on the trace object first.
				Throw New System.ApplicationException("clsDbProduct.GetDataSet: Error retrieving data from table ""Product"": " & ex.Message, ex)
			End Try
		End Using
	End Function

#End Region

End Class
