' Writes a product's values back to one row of the Product table, found by fldProductCode, over an
' open SqlConnection that the caller supplies. One Update overload copies a fixed list of columns
' from a clsDrProduct row into typed parameters. The other builds its SET list from whatever
' SqlParameters the caller passes, taking each column name from the parameter name. Both run a
' single UPDATE with a 60-second timeout and leave the connection open afterwards. Both log
' failures through a TraceObject and rethrow them wrapped in an ApplicationException, except
' thread aborts, which are rethrown unchanged.
Option Strict On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbProduct
#Region "Database access methods"

#Region "Update"

	'Summary: Updates a record in the "Product" table using a supplied data row of the form 'DataRow(clsDbProduct.FieldNameXXX)' where XXX is the field name.
	'Parameters: scConnection - an open SQL connection
	'			 drRow - the source data row
	'Remarks: This is a convenience wrapper for the general update method
	Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal drRow As clsDrProduct)
		' The trace object is scoped to the whole method, so it is disposed on every way out,
		' including after the wrapped exception leaves the Catch block.
		Using cptTrace As New TraceObject

			Dim SQL As String

			' Everything that touches the database is inside this Try, so a closed connection, a
			' bad field name lookup, a type conversion failure or a server error all reach the
			' same two handlers below.
			Try
				' Each column in this list is overwritten from the row on every call, whether or
				' not its value changed. The key column appears only in the WHERE clause, so this
				' overload cannot change a product's code. A column added here needs a matching
				' parameter below, because the server rejects a statement that uses an undeclared
				' @name.
				SQL = "UPDATE [Product] SET " _
					& "[fldProductEANBarcode] = @fldProductEANBarcode, " _
					& "[fldProductGeneralStatement] = @fldProductGeneralStatement, " _
					& "[fldProductDescription] = @fldProductDescription, " _
					& "[fldProductFixWeight] = @fldProductFixWeight, " _
					& "[fldProductMinWeight] = @fldProductMinWeight, " _
					& "[fldProductMaxWeight] = @fldProductMaxWeight, " _
					& "[fldProductMSAGrade] = @fldProductMSAGrade, " _
					& "[fldProductHungStyle] = @fldProductHungStyle, " _
					& "[fldMSAGrillGradeID] = @fldMSAGrillGradeID, " _
					& "[fldMSACornGradeID] = @fldMSACornGradeID, " _
					& "[fldMSARoastGradeID] = @fldMSARoastGradeID, " _
					& "[fldMSAStirFryGradeID] = @fldMSAStirFryGradeID, " _
					& "[fldMSASlowCookGradeID] = @fldMSASlowCookGradeID, " _
					& "[fldMSAThinSliceGradeID] = @fldMSAThinSliceGradeID, " _
					& "[fldProductActive] = @fldProductActive, " _
					& "[fldProductEnterPieces] = @fldProductEnterPieces, " _
					& "[fldProductPrice] = @fldProductPrice, " _
					& "[fldProductUseExpiry] = @fldProductUseExpiry, " _
					& "[fldProductTareWeight] = @fldProductTareWeight, " _
					& "[fldProductTypeID] = @fldProductTypeID, " _
					& "[fldProductTax] = @fldProductTax, " _
					& "[fldProductWeightBase] = @fldProductWeightBase, " _
					& "[fldSpecieCode] = @fldSpecieCode, " _
					& "[fldProductPackage] = @fldProductPackage, " _
					& "[fldProductGrade] = @fldProductGrade, " _
					& "[fldProductAccountingCode] = @fldProductAccountingCode, " _
					& "[fldProductMinLevel] = @fldProductMinLevel, " _
					& "[fldProductValue] = @fldProductValue, " _
					& "[fldProductLevel] = @fldProductLevel, " _
					& "[fldProductPieces] = @fldProductPieces, " _
					& "[fldProductMinLevel2] = @fldProductMinLevel2, " _
					& "[fldProductMaxLevel] = @fldProductMaxLevel, " _
					& "[fldProductLevelDays] = @fldProductLevelDays, " _
					& "[fldProductLevelDays2] = @fldProductLevelDays2, " _
					& "[fldProductLastPrint] = @fldProductLastPrint, " _
					& "[fldProductTriger] = @fldProductTriger, " _
					& "[fldProductLastWarning] = @fldProductLastWarning, " _
					& "[fldProductMaxLevel2] = @fldProductMaxLevel2, " _
					& "[fldProductLevelWeight] = @fldProductLevelWeight, " _
					& "[fldProductCounter] = @fldProductCounter, " _
					& "[fldProductShelfSize] = @fldProductShelfSize, " _
					& "[fldProductPicked] = @fldProductPicked, " _
					& "[fldProductLocationID] = @fldProductLocationID, " _
					& "[fldProductCustCode] = @fldProductCustCode, " _
					& "[fldProductNonInventory] = @fldProductNonInventory, " _
					& "[fldProductPackets] = @fldProductPackets, " _
					& "[fldProductPacked] = @fldProductPacked, " _
					& "[fldProductPackedWeight] = @fldProductPackedWeight, " _
					& "[fldProductNutritionAllergens] = @fldProductNutritionAllergens, " _
					& "[fldProductNutritionIngredients] = @fldProductNutritionIngredients, " _
					& "[fldProductNutritionPotassium] = @fldProductNutritionPotassium, " _
					& "[fldProductNutritionSodium] = @fldProductNutritionSodium, " _
					& "[fldProductNutritionSugars] = @fldProductNutritionSugars, " _
					& "[fldProductNutritionCarbTotal] = @fldProductNutritionCarbTotal, " _
					& "[fldProductNutritionFat] = @fldProductNutritionFat, " _
					& "[fldProductNutritionFatTotal] = @fldProductNutritionFatTotal, " _
					& "[fldProductNutritionProtein] = @fldProductNutritionProtein, " _
					& "[fldProductNutritionEnergy] = @fldProductNutritionEnergy, " _
					& "[fldProductNutritionSize] = @fldProductNutritionSize, " _
					& "[fldProductNutritionServes] = @fldProductNutritionServes, " _
					& "[fldProductCategoryID] = @fldProductCategoryID, " _
					& "[fldProductCustom1] = @fldProductCustom1, " _
					& "[fldProductCustom2] = @fldProductCustom2, " _
					& "[fldProductCustom3] = @fldProductCustom3, " _
					& "[fldProductCustomText1] = @fldProductCustomText1, " _
					& "[fldProductCustomText2] = @fldProductCustomText2, " _
					& "[fldProductRetailReadyPackage] = @fldProductRetailReadyPackage, " _
					& "[fldPriceRetailCost] = @fldPriceRetailCost, " _
					& "[fldPriceRetailPrice1] = @fldPriceRetailPrice1, " _
					& "[fldPriceRetailPrice2] = @fldPriceRetailPrice2, " _
					& "[fldPriceRetailPrice3] = @fldPriceRetailPrice3, " _
					& "[fldPriceRetailPrice4] = @fldPriceRetailPrice4, " _
					& "[fldPriceRetailPrice5] = @fldPriceRetailPrice5, " _
					& "[fldPriceRetailPrice6] = @fldPriceRetailPrice6, " _
					& "[fldProductRetailReadyDescription] = @fldProductRetailReadyDescription, " _
					& "[fldProductPickedTarget] = @fldProductPickedTarget, " _
					& "[fldProductPickedTargetWeight] = @fldProductPickedTargetWeight, " _
					& "[fldProductRetailReadyFixWeight] = @fldProductRetailReadyFixWeight, " _
					& "[fldProductPiecesDependent] = @fldProductPiecesDependent, " _
					& "[fldPriceRetailPrice7] = @fldPriceRetailPrice7, " _
					& "[fldPriceRetailPrice8] = @fldPriceRetailPrice8, " _
					& "[fldPriceRetailPrice9] = @fldPriceRetailPrice9, " _
					& "[fldPriceRetailPrice10] = @fldPriceRetailPrice10, " _
					& "[fldProductHideReplenishment] = @fldProductHideReplenishment, " _
					& "[fldProductWarningDays] = @fldProductWarningDays, " _
					& "[fldMSAShabuShabuGradeID] = @fldMSAShabuShabuGradeID, " _
					& "[fldMSAYakinikuGradeID] = @fldMSAYakinikuGradeID, " _
					& "[fldProductFrozen] = @fldProductFrozen, " _
					& "[fldProductExport] = @fldProductExport, " _
					& "[fldProductCustom4] = @fldProductCustom4, " _
					& "[fldProductCustom5] = @fldProductCustom5, " _
					& "[ProductIsSynch] = @ProductIsSynch, " _
					& "[ProductLabel] = @ProductLabel, " _
					& "[ProductPrice2] = @ProductPrice2, " _
					& "[ProductPosForeColor] = @ProductPosForeColor, " _
					& "[ProductPosBackColor] = @ProductPosBackColor, " _
					& "[ProductPosSortOrder] = @ProductPosSortOrder, " _
					& "[ProductMinPrice] = @ProductMinPrice " _
					& "WHERE [fldProductCode] = @fldProductCode"

				' The command runs on the caller's connection and is disposed here, but the
				' connection is not closed. No Transaction is assigned, so SqlClient refuses to
				' execute if the caller has started a local transaction on this connection.
				Using scmCommand As New SqlCommand(SQL, scConnection)
					' Sixty seconds instead of SqlClient's default of thirty; a timeout raises a
					' SqlException, which the general Catch below logs and wraps.
					scmCommand.CommandTimeout = 60
					' Parameters bind by name, not by position, so the key can be added first even
					' though it appears last in the SQL. A VarChar parameter with no Size set
					' takes its size from the value's length, and a DBNull value from the row is
					' sent as SQL NULL.
					scmCommand.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductCode)
					scmCommand.Parameters.Add("@fldProductEANBarcode", SqlDbType.BigInt).Value = drRow(clsDbProduct.FieldNamefldProductEANBarcode)
					scmCommand.Parameters.Add("@fldProductGeneralStatement", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductGeneralStatement)
					scmCommand.Parameters.Add("@fldProductDescription", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductDescription)
					' Value accepts any object, so a row value that cannot be converted to Money
					' fails only when ExecuteNonQuery sends it, not on this line.
					scmCommand.Parameters.Add("@fldProductFixWeight", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductFixWeight)
					scmCommand.Parameters.Add("@fldProductMinWeight", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductMinWeight)
					scmCommand.Parameters.Add("@fldProductMaxWeight", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductMaxWeight)
					scmCommand.Parameters.Add("@fldProductMSAGrade", SqlDbType.SmallInt).Value = drRow(clsDbProduct.FieldNamefldProductMSAGrade)
					scmCommand.Parameters.Add("@fldProductHungStyle", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductHungStyle)
					scmCommand.Parameters.Add("@fldMSAGrillGradeID", SqlDbType.BigInt).Value = drRow(clsDbProduct.FieldNamefldMSAGrillGradeID)
					scmCommand.Parameters.Add("@fldMSACornGradeID", SqlDbType.BigInt).Value = drRow(clsDbProduct.FieldNamefldMSACornGradeID)
					scmCommand.Parameters.Add("@fldMSARoastGradeID", SqlDbType.BigInt).Value = drRow(clsDbProduct.FieldNamefldMSARoastGradeID)
					scmCommand.Parameters.Add("@fldMSAStirFryGradeID", SqlDbType.BigInt).Value = drRow(clsDbProduct.FieldNamefldMSAStirFryGradeID)
					scmCommand.Parameters.Add("@fldMSASlowCookGradeID", SqlDbType.BigInt).Value = drRow(clsDbProduct.FieldNamefldMSASlowCookGradeID)
					scmCommand.Parameters.Add("@fldMSAThinSliceGradeID", SqlDbType.BigInt).Value = drRow(clsDbProduct.FieldNamefldMSAThinSliceGradeID)
					' Bit parameters send a Boolean True as 1 and False as 0.
					scmCommand.Parameters.Add("@fldProductActive", SqlDbType.Bit).Value = drRow(clsDbProduct.FieldNamefldProductActive)
					scmCommand.Parameters.Add("@fldProductEnterPieces", SqlDbType.Bit).Value = drRow(clsDbProduct.FieldNamefldProductEnterPieces)
					scmCommand.Parameters.Add("@fldProductPrice", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductPrice)
					scmCommand.Parameters.Add("@fldProductUseExpiry", SqlDbType.Bit).Value = drRow(clsDbProduct.FieldNamefldProductUseExpiry)
					scmCommand.Parameters.Add("@fldProductTareWeight", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductTareWeight)
					scmCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = drRow(clsDbProduct.FieldNamefldProductTypeID)
					scmCommand.Parameters.Add("@fldProductTax", SqlDbType.Bit).Value = drRow(clsDbProduct.FieldNamefldProductTax)
					scmCommand.Parameters.Add("@fldProductWeightBase", SqlDbType.Bit).Value = drRow(clsDbProduct.FieldNamefldProductWeightBase)
					scmCommand.Parameters.Add("@fldSpecieCode", SqlDbType.SmallInt).Value = drRow(clsDbProduct.FieldNamefldSpecieCode)
					scmCommand.Parameters.Add("@fldProductPackage", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductPackage)
					scmCommand.Parameters.Add("@fldProductGrade", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductGrade)
					scmCommand.Parameters.Add("@fldProductAccountingCode", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductAccountingCode)
					scmCommand.Parameters.Add("@fldProductMinLevel", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductMinLevel)
					scmCommand.Parameters.Add("@fldProductValue", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductValue)
					scmCommand.Parameters.Add("@fldProductLevel", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductLevel)
					scmCommand.Parameters.Add("@fldProductPieces", SqlDbType.Int).Value = drRow(clsDbProduct.FieldNamefldProductPieces)
					scmCommand.Parameters.Add("@fldProductMinLevel2", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductMinLevel2)
					scmCommand.Parameters.Add("@fldProductMaxLevel", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductMaxLevel)
					scmCommand.Parameters.Add("@fldProductLevelDays", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductLevelDays)
					scmCommand.Parameters.Add("@fldProductLevelDays2", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductLevelDays2)
					' The row's value is sent as SQL datetime; DBNull in the row clears the stored
					' value rather than keeping it.
					scmCommand.Parameters.Add("@fldProductLastPrint", SqlDbType.DateTime).Value = drRow(clsDbProduct.FieldNamefldProductLastPrint)
					scmCommand.Parameters.Add("@fldProductTriger", SqlDbType.Bit).Value = drRow(clsDbProduct.FieldNamefldProductTriger)
					scmCommand.Parameters.Add("@fldProductLastWarning", SqlDbType.DateTime).Value = drRow(clsDbProduct.FieldNamefldProductLastWarning)
					scmCommand.Parameters.Add("@fldProductMaxLevel2", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductMaxLevel2)
					scmCommand.Parameters.Add("@fldProductLevelWeight", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductLevelWeight)
					scmCommand.Parameters.Add("@fldProductCounter", SqlDbType.Bit).Value = drRow(clsDbProduct.FieldNamefldProductCounter)
					scmCommand.Parameters.Add("@fldProductShelfSize", SqlDbType.Int).Value = drRow(clsDbProduct.FieldNamefldProductShelfSize)
					scmCommand.Parameters.Add("@fldProductPicked", SqlDbType.Int).Value = drRow(clsDbProduct.FieldNamefldProductPicked)
					scmCommand.Parameters.Add("@fldProductLocationID", SqlDbType.BigInt).Value = drRow(clsDbProduct.FieldNamefldProductLocationID)
					scmCommand.Parameters.Add("@fldProductCustCode", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductCustCode)
					scmCommand.Parameters.Add("@fldProductNonInventory", SqlDbType.Bit).Value = drRow(clsDbProduct.FieldNamefldProductNonInventory)
					scmCommand.Parameters.Add("@fldProductPackets", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductPackets)
					scmCommand.Parameters.Add("@fldProductPacked", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductPacked)
					scmCommand.Parameters.Add("@fldProductPackedWeight", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductPackedWeight)
					scmCommand.Parameters.Add("@fldProductNutritionAllergens", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductNutritionAllergens)
					scmCommand.Parameters.Add("@fldProductNutritionIngredients", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductNutritionIngredients)
					scmCommand.Parameters.Add("@fldProductNutritionPotassium", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductNutritionPotassium)
					scmCommand.Parameters.Add("@fldProductNutritionSodium", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductNutritionSodium)
					scmCommand.Parameters.Add("@fldProductNutritionSugars", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductNutritionSugars)
					scmCommand.Parameters.Add("@fldProductNutritionCarbTotal", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductNutritionCarbTotal)
					scmCommand.Parameters.Add("@fldProductNutritionFat", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductNutritionFat)
					scmCommand.Parameters.Add("@fldProductNutritionFatTotal", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductNutritionFatTotal)
					scmCommand.Parameters.Add("@fldProductNutritionProtein", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductNutritionProtein)
					scmCommand.Parameters.Add("@fldProductNutritionEnergy", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductNutritionEnergy)
					scmCommand.Parameters.Add("@fldProductNutritionSize", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductNutritionSize)
					scmCommand.Parameters.Add("@fldProductNutritionServes", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductNutritionServes)
					scmCommand.Parameters.Add("@fldProductCategoryID", SqlDbType.BigInt).Value = drRow(clsDbProduct.FieldNamefldProductCategoryID)
					scmCommand.Parameters.Add("@fldProductCustom1", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductCustom1)
					scmCommand.Parameters.Add("@fldProductCustom2", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductCustom2)
					scmCommand.Parameters.Add("@fldProductCustom3", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductCustom3)
					scmCommand.Parameters.Add("@fldProductCustomText1", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductCustomText1)
					scmCommand.Parameters.Add("@fldProductCustomText2", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductCustomText2)
					scmCommand.Parameters.Add("@fldProductRetailReadyPackage", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductRetailReadyPackage)
					scmCommand.Parameters.Add("@fldPriceRetailCost", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldPriceRetailCost)
					scmCommand.Parameters.Add("@fldPriceRetailPrice1", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldPriceRetailPrice1)
					scmCommand.Parameters.Add("@fldPriceRetailPrice2", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldPriceRetailPrice2)
					scmCommand.Parameters.Add("@fldPriceRetailPrice3", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldPriceRetailPrice3)
					scmCommand.Parameters.Add("@fldPriceRetailPrice4", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldPriceRetailPrice4)
					scmCommand.Parameters.Add("@fldPriceRetailPrice5", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldPriceRetailPrice5)
					scmCommand.Parameters.Add("@fldPriceRetailPrice6", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldPriceRetailPrice6)
					scmCommand.Parameters.Add("@fldProductRetailReadyDescription", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductRetailReadyDescription)
					scmCommand.Parameters.Add("@fldProductPickedTarget", SqlDbType.Int).Value = drRow(clsDbProduct.FieldNamefldProductPickedTarget)
					scmCommand.Parameters.Add("@fldProductPickedTargetWeight", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductPickedTargetWeight)
					scmCommand.Parameters.Add("@fldProductRetailReadyFixWeight", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductRetailReadyFixWeight)
					scmCommand.Parameters.Add("@fldProductPiecesDependent", SqlDbType.Bit).Value = drRow(clsDbProduct.FieldNamefldProductPiecesDependent)
					scmCommand.Parameters.Add("@fldPriceRetailPrice7", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldPriceRetailPrice7)
					scmCommand.Parameters.Add("@fldPriceRetailPrice8", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldPriceRetailPrice8)
					scmCommand.Parameters.Add("@fldPriceRetailPrice9", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldPriceRetailPrice9)
					scmCommand.Parameters.Add("@fldPriceRetailPrice10", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldPriceRetailPrice10)
					scmCommand.Parameters.Add("@fldProductHideReplenishment", SqlDbType.Bit).Value = drRow(clsDbProduct.FieldNamefldProductHideReplenishment)
					scmCommand.Parameters.Add("@fldProductWarningDays", SqlDbType.Int).Value = drRow(clsDbProduct.FieldNamefldProductWarningDays)
					scmCommand.Parameters.Add("@fldMSAShabuShabuGradeID", SqlDbType.BigInt).Value = drRow(clsDbProduct.FieldNamefldMSAShabuShabuGradeID)
					scmCommand.Parameters.Add("@fldMSAYakinikuGradeID", SqlDbType.BigInt).Value = drRow(clsDbProduct.FieldNamefldMSAYakinikuGradeID)
					scmCommand.Parameters.Add("@fldProductFrozen", SqlDbType.Bit).Value = drRow(clsDbProduct.FieldNamefldProductFrozen)
					scmCommand.Parameters.Add("@fldProductExport", SqlDbType.Bit).Value = drRow(clsDbProduct.FieldNamefldProductExport)
					scmCommand.Parameters.Add("@fldProductCustom4", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductCustom4)
					scmCommand.Parameters.Add("@fldProductCustom5", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductCustom5)
					scmCommand.Parameters.Add("@ProductIsSynch", SqlDbType.Bit).Value = drRow(clsDbProduct.FieldNameProductIsSynch)
					' From here to the end of the list the types change to NVarChar, Char and
					' Decimal. These values are sent as Unicode text, fixed-length text and
					' decimal instead of the VarChar and Money types used above.
					scmCommand.Parameters.Add("@ProductLabel", SqlDbType.NVarChar).Value = drRow(clsDbProduct.FieldNameProductLabel)
					scmCommand.Parameters.Add("@ProductPrice2", SqlDbType.Decimal).Value = drRow(clsDbProduct.FieldNameProductPrice2)
					scmCommand.Parameters.Add("@ProductPosForeColor", SqlDbType.Char).Value = drRow(clsDbProduct.FieldNameProductPosForeColor)
					scmCommand.Parameters.Add("@ProductPosBackColor", SqlDbType.Char).Value = drRow(clsDbProduct.FieldNameProductPosBackColor)
					scmCommand.Parameters.Add("@ProductPosSortOrder", SqlDbType.Int).Value = drRow(clsDbProduct.FieldNameProductPosSortOrder)
					scmCommand.Parameters.Add("@ProductMinPrice", SqlDbType.Decimal).Value = drRow(clsDbProduct.FieldNameProductMinPrice)

					' The affected-row count is discarded, so a product code that matches no row
					' finishes without any error. Callers that need to know whether a row changed
					' must check for themselves.
					scmCommand.ExecuteNonQuery()
				End Using
			Catch Thr As Threading.ThreadAbortException
				' Handled before the general Catch, so a thread abort is logged and rethrown with
				' its own type and stack instead of being wrapped in an ApplicationException.
				cptTrace.Exception(Thr)
				Throw
			Catch Exc As Exception
				' Any other failure is logged before it is wrapped. The original exception remains
				' available as InnerException, so callers that filter on SqlException must look
				' there rather than at the top-level type.
				cptTrace.Exception(Exc)

				' Throw an exception.
				Throw New ApplicationException("clsDbProduct.Update: Error updating record in table ""Product"": " & Exc.Message, Exc)
			End Try
		End Using
	End Sub

	'Summary: Updates a record in the "Product" table, setting the field values using supplied SQL parameters.
	'Parameters: scConnection - an open SQL connection
	'			 strfldProductCode - the value of the table's primary key, used to map the ID into the SQL query
	'			 aspParams - an array of SQL parameters that supply the field values
	'Remarks: This method validates the parameters and constructs the query before setting the parameters
	'		  and executing the query against the database.
	Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal strfldProductCode As System.String, ByVal ParamArray aspParams() As SqlParameter)
		' Same trace scope as the row-based overload: disposed on every way out, including the
		' wrapped rethrow.
		Using cptTrace As New TraceObject

			Dim SQL As System.String

			' Holds one "[column] = @parameter" assignment for each supplied parameter, in the
			' order the caller gave them; the order has no effect on the result.
			Dim astrFieldSets As New List(Of String)

			Try
				' An empty aspParams leaves the list empty and the SET clause blank, which the
				' server rejects as invalid syntax. Passing Nothing for the array fails here with
				' a NullReferenceException. The general handler wraps both cases.
				For Each sp As SqlParameter In aspParams
					' The leading '@' is required because the same name serves as the SQL variable
					' as written and, once the '@' is removed, as the column name.
					If Not sp.ParameterName.StartsWith("@") Then
						' Thrown inside the Try, so the general handler catches and wraps it. The
						' caller sees the clsDbProduct.Update error prefix, followed by this text
						' as the inner message.
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					End If
					' Example: a parameter named @fldProductPrice yields [fldProductPrice] =
					' @fldProductPrice. The name after the '@' must therefore match a Product
					' column exactly, or the server reports an invalid column.
					astrFieldSets.Add("[" & sp.ParameterName.TrimStart("@"c) & "] = " & sp.ParameterName)
				Next

				' With parameters @fldProductPrice and @fldProductActive this gives UPDATE
				' [Product] SET [fldProductPrice] = @fldProductPrice, [fldProductActive] =
				' @fldProductActive WHERE [fldProductCode] = @fldProductCode. Unlike the row-based
				' overload, columns that are not passed keep their stored values.
				SQL = "UPDATE [Product] SET " & String.Join(", ", astrFieldSets.ToArray) & " WHERE [fldProductCode] = @fldProductCode"

				' Runs on the caller's open connection with no Transaction assigned, as in the
				' other overload, and leaves the connection open afterwards.
				Using scmCommand As New SqlCommand(SQL, scConnection)
					scmCommand.CommandTimeout = 60
					' The key is bound separately from aspParams. A strfldProductCode of Nothing
					' leaves this parameter's Value null, which SqlClient treats as not supplied,
					' so the server rejects the statement.
					scmCommand.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = strfldProductCode
					' AddRange puts each supplied parameter into this command's collection. A
					' SqlParameter that another command's collection still holds is refused with
					' an ArgumentException, so parameter objects cannot be shared with such a
					' command.
					scmCommand.Parameters.AddRange(aspParams)
					' As in the row-based overload, the affected-row count is ignored, so an
					' unknown product code updates nothing and raises no error.
					scmCommand.ExecuteNonQuery()
				End Using
			Catch thr As Threading.ThreadAbortException
				' Thread aborts are logged and rethrown unwrapped, the same as in the row-based
				' overload.
				cptTrace.Exception(thr)
				Throw
			Catch exc As Exception
				cptTrace.Exception(exc)
				' Both overloads use the same message prefix, so the text alone does not show
				' which overload failed; the inner exception carries the original cause.
				Throw New ApplicationException("clsDbProduct.Update: Error updating record in table ""Product"": " & exc.Message, exc)
			End Try
		End Using
	End Sub

#End Region

#End Region

End Class
