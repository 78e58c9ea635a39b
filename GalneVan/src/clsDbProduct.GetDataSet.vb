' Reads rows of the Product table into a new clsDsProduct, either all rows or rows filtered by
' SqlParameter values, optionally sorted. Every public method starts from the same fixed column
' list. When there are parameters, it appends a WHERE clause whose column names come from the
' parameter names with the "@" removed. The sort methods then append an ORDER BY built by
' BuildOrderBy, which accepts only columns that exist in an empty clsDsProduct's "Product" table.
' The finished SQL runs on a fresh connection from g_strConnectionString, with a 60 second
' timeout. Any failure is traced through TraceObject; a ThreadAbortException is rethrown unchanged
' and every other exception is wrapped in an ApplicationException. The whole file is compiled only
' when the POS constant equals 1.
#If POS = 1 Then
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbProduct

#Region "Data retrieving methods"

#Region "Datasets"

	''' <summary>
	''' Retrieves all records of the table returning a dataset
	''' </summary>
	''' <returns>New dataset containing records of the table</returns>
	Friend Overloads Shared Function GetDataSet() As clsDsProduct
		' The trace object spans the Try and both Catch blocks, so a failure can be recorded on it
		' before it is disposed.
		Using objTrace = New TraceObject
			Try
				'Create command text
				Dim strSql As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"

				' Each call opens its own connection. The Using block disposes it, and so closes
				' it, even when the open, the fill or the SQL fails.
				Using objConnection As New SqlConnection(g_strConnectionString)
					objConnection.Open()
					Using objCommand As New SqlCommand(strSql, objConnection)
						' The timeout is in seconds and applies to the single SELECT that Fill
						' executes. It is twice the SqlCommand default of 30.
						objCommand.CommandTimeout = 60
						Using objAdapter As New SqlDataAdapter(objCommand)
							'Fill the dataset
							GetDataSet = New clsDsProduct
							' Fill loads the result under the table name "Product", matching it to
							' the dataset's table of that name. If the dataset has no such table,
							' Fill adds one. No rows gives an empty table, not an error.
							objAdapter.Fill(GetDataSet, "Product")
						End Using
					End Using
					' This is reached only when the fill succeeded; on an exception, the Using
					' block's Dispose closes the connection instead.
					objConnection.Close()
				End Using
			Catch exThread As System.Threading.ThreadAbortException
				objTrace.Exception(exThread)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				' The original exception is kept as InnerException. Every method in this file uses
				' this same "clsDbProduct.GetDataSet" prefix, so the inner exception and the trace
				' tell which query failed.
				Throw New ApplicationException("clsDbProduct.GetDataSet: Error retrieving data from table ""Product"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Retrieves all records of the table returning a dataset
	''' </summary>
	''' <returns>New dataset containing records of the table</returns>
	Friend Overloads Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsProduct
		Using objTrace = New TraceObject
			' BuildOrderBy runs inside the Try and before the connection opens. A bad sort
			' expression therefore fails without touching the database and reaches the caller
			' wrapped by the Catch at 74. For example, "fldProductDescription desc,
			' fldProductCode" becomes "[fldProductDescription] DESC, [fldProductCode]".
			Try
				'Build the sort expression from columns of the table
				Dim strOrderByColumns As String = BuildOrderBy(strOrderBy)

				'Create command text
				Dim strSql As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]" _
				 & " ORDER BY " & strOrderByColumns

				' The SQL is complete at this point: the fixed column list plus the validated
				' ORDER BY, with no WHERE clause. So all rows of the table are returned in the
				' requested order.
				Using objConnection As New SqlConnection(g_strConnectionString)
					objConnection.Open()
					Using objCommand As New SqlCommand(strSql, objConnection)
						objCommand.CommandTimeout = 60
						Using objAdapter As New SqlDataAdapter(objCommand)
							'Fill the dataset
							GetDataSetSort = New clsDsProduct
							' The result is a new dataset on every call; nothing is cached or
							' shared between calls.
							objAdapter.Fill(GetDataSetSort, "Product")
						End Using
					End Using
					objConnection.Close()
				End Using
			Catch exThread As System.Threading.ThreadAbortException
				objTrace.Exception(exThread)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbProduct.GetDataSet: Error retrieving data from table ""Product"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Retrieves amount of records based on supplied parameters returning a dataset
	''' </summary>
	''' <param name="aspParams">SQL parameters used as conditions</param>
	''' <returns>New dataset containing records matching the parameters</returns>
	Friend Overloads Shared Function GetDataSet(ParamArray aspParams() As SqlParameter) As clsDsProduct
		Using objTrace = New TraceObject
			Try
				'Create command text
				Dim objParam As SqlParameter
				' This list collects one "[column] = @name" condition per parameter, in the order
				' the parameters were passed.
				Dim lstWhere As New List(Of String)
				Dim strSql As String

				strSql = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"

				' Each parameter name doubles as the column name, so callers must name parameters
				' after columns. For example, @fldProductCode with value 12 gives
				' "[fldProductCode] = @fldProductCode", and a second parameter is joined with AND.
				' Trim removes every "@" from both ends of the name.
				For Each objParam In aspParams
					'Check that parameter name begins with "@"
					If Not objParam.ParameterName.StartsWith("@") Then
						' This is thrown inside the Try, so the caller receives it wrapped in the
						' generic ApplicationException from the Catch at 123, not as it is here.
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
					End If
					lstWhere.Add("[" & objParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & objParam.ParameterName)
				Next
				' With an empty parameter array, no WHERE is added and every row of the table is
				' returned.
				If lstWhere.Count > 0 Then
					strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")
				End If

				Using objConnection As New SqlConnection(g_strConnectionString)
					objConnection.Open()
					Using objCommand As New SqlCommand(strSql, objConnection)
						objCommand.CommandTimeout = 60
						' These are the caller's own SqlParameter instances, attached to this
						' command. SqlClient lets a parameter belong to only one
						' SqlParameterCollection at a time.
						objCommand.Parameters.AddRange(aspParams)
						Using objAdapter As New SqlDataAdapter(objCommand)
							'Fill the dataset
							GetDataSet = New clsDsProduct
							' Only rows matching every condition are loaded, because the
							' conditions are ANDed. Two parameters naming the same column produce
							' two conditions on that column.
							objAdapter.Fill(GetDataSet, "Product")
						End Using
					End Using
					objConnection.Close()
				End Using
			Catch exThread As System.Threading.ThreadAbortException
				objTrace.Exception(exThread)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbProduct.GetDataSet: Error retrieving data from table ""Product"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Retrieves amount of records based on supplied parameters returning a dataset
	''' </summary>
	''' <param name="aspParams">SQL parameters used as conditions</param>
	''' <returns>New dataset containing records matching the parameters</returns>
	Friend Overloads Shared Function GetDataSetSort(ByVal strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDsProduct
		Using objTrace = New TraceObject
			Try
				'Create command text
				Dim objParam As SqlParameter
				' Same WHERE construction as the filtered GetDataSet, with an ORDER BY added at
				' the end.
				Dim lstWhere As New List(Of String)
				Dim strSql As String

				strSql = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"

				' Parameter names are checked and turned into "[column] = @name" conditions,
				' exactly as in the filtered GetDataSet overload.
				For Each objParam In aspParams
					'Check that parameter name begins with "@"
					If Not objParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
					End If
					lstWhere.Add("[" & objParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & objParam.ParameterName)
				Next
				' The WHERE clause must be appended before the ORDER BY, because SQL requires that
				' order. The ORDER BY is always appended, so an empty or Nothing strOrderBy throws
				' from BuildOrderBy instead of returning unsorted rows.
				If lstWhere.Count > 0 Then
					strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")
				End If
				'Build the sort expression from columns of the table
				strSql &= " ORDER BY " & BuildOrderBy(strOrderBy)

				Using objConnection As New SqlConnection(g_strConnectionString)
					objConnection.Open()
					Using objCommand As New SqlCommand(strSql, objConnection)
						objCommand.CommandTimeout = 60
						' The parameters are added only after the SQL text is final. Their names
						' must match the placeholders written into the WHERE clause.
						objCommand.Parameters.AddRange(aspParams)
						Using objAdapter As New SqlDataAdapter(objCommand)
							'Fill the dataset
							GetDataSetSort = New clsDsProduct
							' The rows arrive already sorted by the server, in the order given by
							' strOrderBy.
							objAdapter.Fill(GetDataSetSort, "Product")
						End Using
					End Using
					objConnection.Close()
				End Using
			Catch exThread As System.Threading.ThreadAbortException
				objTrace.Exception(exThread)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbProduct.GetDataSet: Error retrieving data from table ""Product"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Retrieves amount of records based on supplied parameters returning a dataset
	''' </summary>
	''' <param name="aspParams">SQL parameters used as conditions</param>
	''' <returns>New dataset containing records matching the parameters</returns>
	Friend Overloads Shared Function GetDataSetLike(ParamArray aspParams() As SqlParameter) As clsDsProduct
		Using objTrace = New TraceObject
			Try
				'Create command text
				Dim objParam As SqlParameter
				' This list collects one condition per parameter, using LIKE for string values and
				' equality for everything else.
				Dim lstWhere As New List(Of String)
				Dim strSql As String

				strSql = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"

				For Each objParam In aspParams
					'Check that parameter name begins with "@"
					If Not objParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
					End If
					' String values are compared with LIKE, and no wildcards are added, so callers
					' must supply them; "Beef%" on @fldProductDescription matches descriptions
					' starting with Beef, while plain "Beef" matches only the exact text. Numeric,
					' Boolean, DBNull or Nothing values fall through to equality, because TypeOf
					' is False for them.
					If TypeOf objParam.Value Is String Then
						lstWhere.Add("[" & objParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & objParam.ParameterName)
					Else
						lstWhere.Add("[" & objParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & objParam.ParameterName)
					End If
				Next
				' With no parameters, the query returns all rows, just as the unfiltered
				' GetDataSet does.
				If lstWhere.Count > 0 Then
					strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")
				End If

				Using objConnection As New SqlConnection(g_strConnectionString)
					objConnection.Open()
					Using objCommand As New SqlCommand(strSql, objConnection)
						objCommand.CommandTimeout = 60
						' The parameter values, wildcards included, travel as SQL parameters; only
						' the column names derived from the parameter names become part of the SQL
						' text.
						objCommand.Parameters.AddRange(aspParams)
						Using objAdapter As New SqlDataAdapter(objCommand)
							'Fill the dataset
							GetDataSetLike = New clsDsProduct
							' As in the other methods, the result is a new clsDsProduct whose
							' "Product" table holds the matching rows.
							objAdapter.Fill(GetDataSetLike, "Product")
						End Using
					End Using
					objConnection.Close()
				End Using
			Catch exThread As System.Threading.ThreadAbortException
				objTrace.Exception(exThread)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbProduct.GetDataSet: Error retrieving data from table ""Product"": " & ex.Message, ex)
			End Try
		End Using
	End Function


	''' <summary>
	''' Retrieves amount of records based on supplied parameters returning a dataset
	''' </summary>
	''' <param name="aspParams">SQL parameters used as conditions</param>
	''' <returns>New dataset containing records matching the parameters</returns>
	Friend Overloads Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDsProduct
		Using objTrace = New TraceObject
			Try
				'Create command text
				Dim objParam As SqlParameter
				' This combines the LIKE filtering of GetDataSetLike with the mandatory ORDER BY
				' of the sort methods.
				Dim lstWhere As New List(Of String)
				Dim strSql As String

				strSql = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"

				For Each objParam In aspParams
					'Check that parameter name begins with "@"
					If Not objParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
					End If
					' As in GetDataSetLike, string values become LIKE conditions with
					' caller-supplied wildcards, and all other values become equality conditions.
					If TypeOf objParam.Value Is String Then
						lstWhere.Add("[" & objParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & objParam.ParameterName)
					Else
						lstWhere.Add("[" & objParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & objParam.ParameterName)
					End If
				Next
				' The WHERE clause precedes the ORDER BY; an empty strOrderBy still throws from
				' BuildOrderBy, even when the filter is valid.
				If lstWhere.Count > 0 Then
					strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")
				End If
				'Build the sort expression from columns of the table
				strSql &= " ORDER BY " & BuildOrderBy(strOrderBy)

				Using objConnection As New SqlConnection(g_strConnectionString)
					objConnection.Open()
					Using objCommand As New SqlCommand(strSql, objConnection)
						objCommand.CommandTimeout = 60
						' The parameters are attached only after the SQL text, including the ORDER
						' BY, is complete.
						objCommand.Parameters.AddRange(aspParams)
						Using objAdapter As New SqlDataAdapter(objCommand)
							'Fill the dataset
							GetDataSetLikeSort = New clsDsProduct
							' Rows matching every condition are loaded, in the order the validated
							' sort expression gives.
							objAdapter.Fill(GetDataSetLikeSort, "Product")
						End Using
					End Using
					objConnection.Close()
				End Using
			Catch exThread As System.Threading.ThreadAbortException
				objTrace.Exception(exThread)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbProduct.GetDataSet: Error retrieving data from table ""Product"": " & ex.Message, ex)
			End Try
		End Using
	End Function


#End Region

	''' <summary>
	''' Builds an ORDER BY list from column names of the table, each optionally followed by ASC or DESC
	''' </summary>
	Private Shared Function BuildOrderBy(ByVal strOrderBy As String) As String
		' This list collects the validated, bracketed sort items, in the order the caller listed
		' them.
		Dim lstItems As New List(Of String)
		' An empty clsDsProduct is created only to read its schema. A sort column is accepted only
		' if the dataset's "Product" table defines it, which keeps arbitrary text out of the ORDER
		' BY.
		Using dsColumns As New clsDsProduct
			Dim tblProduct As System.Data.DataTable = dsColumns.Tables("Product")
			' Nothing is treated as an empty string, and an empty string splits into one empty
			' item that fails at 300. So an empty sort is rejected, and so is a trailing comma
			' such as "fldProductCode,".
			For Each strItem As String In If(strOrderBy, String.Empty).Split(","c)
				' Any run of spaces or tabs separates the parts, so "fldProductCode   DESC" gives
				' two parts. A column name containing a space cannot be used, even in brackets.
				Dim astrParts() As String = strItem.Trim().Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
				' Each item must be a column, optionally followed by a direction; "fldProductCode
				' DESC X" has three parts and is rejected.
				If astrParts.Length = 0 OrElse astrParts.Length > 2 Then
					Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
				End If
				Dim strColumn As String = astrParts(0)
				' One surrounding pair of brackets is stripped, so "[fldProductCode]" and
				' "fldProductCode" are treated alike. The length check leaves "[]" unchanged.
				If strColumn.Length > 2 AndAlso strColumn.StartsWith("[") AndAlso strColumn.EndsWith("]") Then
					strColumn = strColumn.Substring(1, strColumn.Length - 2)
				End If
				' DataColumnCollection.Contains ignores case, so "fldproductcode" is accepted. A
				' schema without a "Product" table rejects every sort expression.
				If tblProduct Is Nothing OrElse Not tblProduct.Columns.Contains(strColumn) Then
					Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
				End If
				Dim strDirection As String = String.Empty
				If astrParts.Length = 2 Then
					' Only ASC or DESC, in any case, is allowed. It is written in upper case, so
					' "desc" becomes " DESC"; with no direction given, nothing is appended and the
					' server default applies.
					If String.Equals(astrParts(1), "ASC", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(astrParts(1), "DESC", StringComparison.OrdinalIgnoreCase) Then
						strDirection = " " & astrParts(1).ToUpperInvariant()
					Else
						Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
					End If
				End If
				' The column name is taken from the schema rather than from the caller's text, so
				' its spelling follows the dataset, and any "]" is doubled so the bracketed
				' identifier stays intact. For example, "fldproductcode desc" yields the schema's
				' column name in brackets followed by " DESC".
				lstItems.Add("[" & tblProduct.Columns(strColumn).ColumnName.Replace("]", "]]") & "]" & strDirection)
			Next
		End Using
		' The items are joined with ", " in the order given; "a, b DESC" on valid columns gives
		' "[a], [b] DESC".
		Return Join(lstItems.ToArray, ", ")
	End Function

#End Region

End Class
#End If
