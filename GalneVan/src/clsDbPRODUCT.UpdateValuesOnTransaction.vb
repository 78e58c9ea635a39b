' Writes one product's full set of columns to the PRODUCT table in a single parameterized UPDATE,
' run on a connection and transaction that the caller already owns. The caller supplies every
' column value, and the row is found by its product code. Optional values arrive as Nothing and
' are sent as database NULL. Required values are bound as they are. Any failure goes to the
' performance trace object and is then raised again to the caller, so committing or rolling back
' stays the caller's job.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPRODUCT
	''' <summary>
	''' Overwrites every listed column of the row whose fldProductCode equals strfldProductCode, so
	''' a caller changing one field must still pass the current values of all the others. Nullable
	''' arguments (the ones marked with ?) and reference-type strings may be Nothing, which clears
	''' the column to NULL. The plain Long and Boolean arguments cannot be Nothing, so those columns
	''' always receive a concrete value, for example 0 or False. The connection must be open and
	''' must own stTransaction; the method neither opens, commits nor rolls back anything.
	''' </summary>
	Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal strfldProductCode As String, ByVal lngfldProductEANBarcode As Long, ByVal strfldProductGeneralStatement As String, ByVal strfldProductDescription As String, ByVal decfldProductFixWeight? As Decimal, ByVal decfldProductMinWeight? As Decimal, ByVal decfldProductMaxWeight? As Decimal, ByVal shtfldProductMSAGrade? As Short, ByVal strfldProductHungStyle As String, ByVal lngfldMSAGrillGradeID As Long, ByVal lngfldMSACornGradeID As Long, ByVal lngfldMSARoastGradeID As Long, ByVal lngfldMSAStirFryGradeID As Long, ByVal lngfldMSASlowCookGradeID As Long, ByVal lngfldMSAThinSliceGradeID As Long, ByVal blnfldProductActive? As Boolean, ByVal blnfldProductEnterPieces As Boolean, ByVal decfldProductPrice? As Decimal, ByVal blnfldProductUseExpiry As Boolean, ByVal decfldProductTareWeight? As Decimal, ByVal intfldProductTypeID? As Integer, ByVal blnfldProductTax? As Boolean, ByVal blnfldProductWeightBase? As Boolean, ByVal shtfldSpecieCode? As Short, ByVal strfldProductPackage As String, ByVal strfldProductGrade As String, ByVal strfldProductAccountingCode As String, ByVal decfldProductMinLevel? As Decimal, ByVal decfldProductValue? As Decimal, ByVal decfldProductLevel? As Decimal, ByVal intfldProductPieces? As Integer, ByVal decfldProductLevelWeight? As Decimal, ByVal decfldProductMaxLevel2? As Decimal, ByVal dtfldProductLastWarning? As DateTime, ByVal blnfldProductTriger? As Boolean, ByVal blnfldProductNonInventory? As Boolean, ByVal dtfldProductLastPrint? As DateTime, ByVal strfldProductLevelDays2 As String, ByVal strfldProductLevelDays As String, ByVal decfldProductMaxLevel? As Decimal, ByVal decfldProductMinLevel2? As Decimal, ByVal blnfldProductCounter? As Boolean, ByVal intfldProductShelfSize? As Integer, ByVal intfldProductPicked? As Integer, ByVal lngfldProductLocationID? As Long, ByVal strfldProductCustCode As String, ByVal decfldProductPackets? As Decimal, ByVal decfldProductPacked? As Decimal, ByVal strfldProductNutritionAllergens As String, ByVal strfldProductNutritionIngredients As String, ByVal decfldProductNutritionPotassium? As Decimal, ByVal decfldProductNutritionSodium? As Decimal, ByVal decfldProductNutritionSugars? As Decimal, ByVal decfldProductNutritionCarbTotal? As Decimal, ByVal decfldProductNutritionFat? As Decimal, ByVal decfldProductNutritionProtein? As Decimal, ByVal decfldProductNutritionEnergy? As Decimal, ByVal decfldProductNutritionSize? As Decimal, ByVal decfldProductNutritionServes? As Decimal, ByVal lngfldProductCategoryID? As Long, ByVal decfldProductNutritionFatTotal? As Decimal, ByVal strfldProductCustom3 As String, ByVal strfldProductCustom2 As String, ByVal strfldProductCustom1 As String, ByVal strfldProductCustomText2 As String, ByVal strfldProductCustomText1 As String, ByVal decfldProductPackedWeight? As Decimal, ByVal decfldPriceRetailCost? As Decimal, ByVal decfldPriceRetailPrice1? As Decimal, ByVal decfldPriceRetailPrice2? As Decimal, ByVal decfldPriceRetailPrice3? As Decimal, ByVal decfldPriceRetailPrice4? As Decimal, ByVal decfldPriceRetailPrice5? As Decimal, ByVal decfldPriceRetailPrice6? As Decimal, ByVal strfldProductRetailReadyDescription As String, ByVal strfldProductRetailReadyPackage As String, ByVal intfldProductPickedTarget? As Integer, ByVal decfldProductPickedTargetWeight? As Decimal, ByVal decfldProductRetailReadyFixWeight? As Decimal, ByVal blnfldProductPiecesDependent? As Boolean, ByVal decfldPriceRetailPrice7? As Decimal, ByVal decfldPriceRetailPrice8? As Decimal, ByVal decfldPriceRetailPrice9? As Decimal, ByVal decfldPriceRetailPrice10? As Decimal, ByVal blnfldProductHideReplenishment? As Boolean, ByVal intfldProductWarningDays? As Integer, ByVal blnfldProductFrozen? As Boolean, ByVal blnfldProductExport? As Boolean, ByVal lngfldMSAShabuShabuGradeID As Long, ByVal lngfldMSAYakinikuGradeID As Long, ByVal blnProductIsSynch? As Boolean, ByVal strProductLabel As String, ByVal decProductMinPrice? As Decimal, ByVal decProductPrice2? As Decimal, ByVal strfldProductCustom4 As String, ByVal strfldProductCustom5 As String, ByVal strProductPosForeColor As String, ByVal strProductPosBackColor As String, ByVal intProductPosSortOrder? As Integer)
		' The trace object spans the whole call and is disposed when the Using block ends, whether
		' the update succeeds or throws. The catch blocks run inside this Using, so they can still
		' hand the exception to it before it is disposed.
		Using objPerformance As New modPerformance.TraceObject()
			' Everything that can fail is inside this Try, so building the command, binding
			' parameters and executing all go through the same two catch paths.
			Try
				' The SET list names every updatable column once, and the product code appears
				' only in the WHERE clause, so the key itself is never changed here. Every @name
				' in this text must match a name added below exactly, because SqlClient binds by
				' name and not by position. A placeholder with no matching parameter makes
				' execution fail. A parameter added with no placeholder is simply unused. Some
				' column names carry the fld prefix and some do not; they are written as the table
				' defines them.
				Const strSQL As String = "UPDATE [PRODUCT] SET [fldProductEANBarcode] = @fldProductEANBarcode, [fldProductGeneralStatement] = @fldProductGeneralStatement, [fldProductDescription] = @fldProductDescription, [fldProductFixWeight] = @fldProductFixWeight, [fldProductMinWeight] = @fldProductMinWeight, [fldProductMaxWeight] = @fldProductMaxWeight, [fldProductMSAGrade] = @fldProductMSAGrade, [fldProductHungStyle] = @fldProductHungStyle, [fldMSAGrillGradeID] = @fldMSAGrillGradeID, [fldMSACornGradeID] = @fldMSACornGradeID, [fldMSARoastGradeID] = @fldMSARoastGradeID, [fldMSAStirFryGradeID] = @fldMSAStirFryGradeID, [fldMSASlowCookGradeID] = @fldMSASlowCookGradeID, [fldMSAThinSliceGradeID] = @fldMSAThinSliceGradeID, [fldProductActive] = @fldProductActive, [fldProductEnterPieces] = @fldProductEnterPieces, [fldProductPrice] = @fldProductPrice, [fldProductUseExpiry] = @fldProductUseExpiry, [fldProductTareWeight] = @fldProductTareWeight, [fldProductTypeID] = @fldProductTypeID, [fldProductTax] = @fldProductTax, [fldProductWeightBase] = @fldProductWeightBase, [fldSpecieCode] = @fldSpecieCode, [fldProductPackage] = @fldProductPackage, [fldProductGrade] = @fldProductGrade, [fldProductAccountingCode] = @fldProductAccountingCode, [fldProductMinLevel] = @fldProductMinLevel, [fldProductValue] = @fldProductValue, [fldProductLevel] = @fldProductLevel, [fldProductPieces] = @fldProductPieces, [fldProductLevelWeight] = @fldProductLevelWeight, [fldProductMaxLevel2] = @fldProductMaxLevel2, [fldProductLastWarning] = @fldProductLastWarning, [fldProductTriger] = @fldProductTriger, [fldProductNonInventory] = @fldProductNonInventory, [fldProductLastPrint] = @fldProductLastPrint, [fldProductLevelDays2] = @fldProductLevelDays2, [fldProductLevelDays] = @fldProductLevelDays, [fldProductMaxLevel] = @fldProductMaxLevel, [fldProductMinLevel2] = @fldProductMinLevel2, [fldProductCounter] = @fldProductCounter, [fldProductShelfSize] = @fldProductShelfSize, [fldProductPicked] = @fldProductPicked, [fldProductLocationID] = @fldProductLocationID, [fldProductCustCode] = @fldProductCustCode, [fldProductPackets] = @fldProductPackets, [fldProductPacked] = @fldProductPacked, [fldProductNutritionAllergens] = @fldProductNutritionAllergens, [fldProductNutritionIngredients] = @fldProductNutritionIngredients, [fldProductNutritionPotassium] = @fldProductNutritionPotassium, [fldProductNutritionSodium] = @fldProductNutritionSodium, [fldProductNutritionSugars] = @fldProductNutritionSugars, [fldProductNutritionCarbTotal] = @fldProductNutritionCarbTotal, [fldProductNutritionFat] = @fldProductNutritionFat, [fldProductNutritionProtein] = @fldProductNutritionProtein, [fldProductNutritionEnergy] = @fldProductNutritionEnergy, [fldProductNutritionSize] = @fldProductNutritionSize, [fldProductNutritionServes] = @fldProductNutritionServes, [fldProductCategoryID] = @fldProductCategoryID, [fldProductNutritionFatTotal] = @fldProductNutritionFatTotal, [fldProductCustom3] = @fldProductCustom3, [fldProductCustom2] = @fldProductCustom2, [fldProductCustom1] = @fldProductCustom1, [fldProductCustomText2] = @fldProductCustomText2, [fldProductCustomText1] = @fldProductCustomText1, [fldProductPackedWeight] = @fldProductPackedWeight, [fldPriceRetailCost] = @fldPriceRetailCost, [fldPriceRetailPrice1] = @fldPriceRetailPrice1, [fldPriceRetailPrice2] = @fldPriceRetailPrice2, [fldPriceRetailPrice3] = @fldPriceRetailPrice3, [fldPriceRetailPrice4] = @fldPriceRetailPrice4, [fldPriceRetailPrice5] = @fldPriceRetailPrice5, [fldPriceRetailPrice6] = @fldPriceRetailPrice6, [fldProductRetailReadyDescription] = @fldProductRetailReadyDescription, [fldProductRetailReadyPackage] = @fldProductRetailReadyPackage, [fldProductPickedTarget] = @fldProductPickedTarget, [fldProductPickedTargetWeight] = @fldProductPickedTargetWeight, [fldProductRetailReadyFixWeight] = @fldProductRetailReadyFixWeight, [fldProductPiecesDependent] = @fldProductPiecesDependent, [fldPriceRetailPrice7] = @fldPriceRetailPrice7, [fldPriceRetailPrice8] = @fldPriceRetailPrice8, [fldPriceRetailPrice9] = @fldPriceRetailPrice9, [fldPriceRetailPrice10] = @fldPriceRetailPrice10, [fldProductHideReplenishment] = @fldProductHideReplenishment, [fldProductWarningDays] = @fldProductWarningDays, [fldProductFrozen] = @fldProductFrozen, [fldProductExport] = @fldProductExport, [fldMSAShabuShabuGradeID] = @fldMSAShabuShabuGradeID, [fldMSAYakinikuGradeID] = @fldMSAYakinikuGradeID, [ProductIsSynch] = @ProductIsSynch, [ProductLabel] = @ProductLabel, [ProductMinPrice] = @ProductMinPrice, [ProductPrice2] = @ProductPrice2, [fldProductCustom4] = @fldProductCustom4, [fldProductCustom5] = @fldProductCustom5, [ProductPosForeColor] = @ProductPosForeColor, [ProductPosBackColor] = @ProductPosBackColor, [ProductPosSortOrder] = @ProductPosSortOrder WHERE [fldProductCode] = @fldProductCode"
				' Passing stTransaction enlists the command in the caller's transaction. SqlClient
				' requires this when the connection has a pending local transaction, and it throws
				' on execute if the command's transaction is missing or belongs to another
				' connection. Disposing the command at End Using leaves both the connection and
				' the transaction open for the caller.
				Using scmdUpdate As New SqlCommand(strSQL, scConnection, stTransaction)
						' Five seconds is the limit for the server to finish the statement. If a
						' lock held by another transaction on this row outlasts it, SqlClient
						' raises a timeout SqlException, which the generic catch below wraps.
						scmdUpdate.CommandTimeout = 5
						' The key is bound with no Nothing check. If Value is left as Nothing,
						' SqlClient treats the parameter as not supplied and execution fails, so
						' callers must always pass a real code. VarChar with no Size set takes its
						' length from the value.
						scmdUpdate.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = strfldProductCode
						' The barcode is a plain Long and always sent. A caller with no barcode
						' therefore stores 0, not NULL.
						scmdUpdate.Parameters.Add("@fldProductEANBarcode", SqlDbType.BigInt).Value = lngfldProductEANBarcode
						' The general statement and the description below are also bound without a
						' Nothing check, so they carry the same requirement as the key: callers
						' must pass a string, possibly an empty one, never Nothing.
						scmdUpdate.Parameters.Add("@fldProductGeneralStatement", SqlDbType.VarChar).Value = strfldProductGeneralStatement
						scmdUpdate.Parameters.Add("@fldProductDescription", SqlDbType.VarChar).Value = strfldProductDescription
						' This pattern repeats for every optional argument. A Nullable with no
						' value is replaced by DBNull.Value, which is what SqlClient sends as SQL
						' NULL. Assigning the empty Nullable itself would leave the parameter
						' unsupplied. Money keeps four decimal places, so a weight such as
						' 12.34567 is not stored with all five digits.
						If decfldProductFixWeight Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductFixWeight", SqlDbType.Money).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductFixWeight", SqlDbType.Money).Value = decfldProductFixWeight
						End If
						' The minimum and maximum weights are bound independently, so no check
						' here relates them to each other or to the fixed weight. Any combination
						' the caller passes is written as is.
						If decfldProductMinWeight Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductMinWeight", SqlDbType.Money).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductMinWeight", SqlDbType.Money).Value = decfldProductMinWeight
						End If
						If decfldProductMaxWeight Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductMaxWeight", SqlDbType.Money).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductMaxWeight", SqlDbType.Money).Value = decfldProductMaxWeight
						End If
						' SmallInt takes the Short directly. With Nothing, the grade column
						' becomes NULL.
						If shtfldProductMSAGrade Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductMSAGrade", SqlDbType.SmallInt).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductMSAGrade", SqlDbType.SmallInt).Value = shtfldProductMSAGrade
						End If
						' Strings are reference types, so "Is Nothing" tests for a null reference.
						' An empty string is not Nothing and is stored as an empty value rather
						' than NULL.
						If strfldProductHungStyle Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductHungStyle", SqlDbType.VarChar).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductHungStyle", SqlDbType.VarChar).Value = strfldProductHungStyle
						End If
						' The six grade IDs here are plain Long arguments, so they are always sent
						' as numbers and can never be cleared to NULL by this method. A caller
						' with no grade passes whatever number it uses for that case, typically 0.
						scmdUpdate.Parameters.Add("@fldMSAGrillGradeID", SqlDbType.BigInt).Value = lngfldMSAGrillGradeID
						scmdUpdate.Parameters.Add("@fldMSACornGradeID", SqlDbType.BigInt).Value = lngfldMSACornGradeID
						scmdUpdate.Parameters.Add("@fldMSARoastGradeID", SqlDbType.BigInt).Value = lngfldMSARoastGradeID
						scmdUpdate.Parameters.Add("@fldMSAStirFryGradeID", SqlDbType.BigInt).Value = lngfldMSAStirFryGradeID
						scmdUpdate.Parameters.Add("@fldMSASlowCookGradeID", SqlDbType.BigInt).Value = lngfldMSASlowCookGradeID
						scmdUpdate.Parameters.Add("@fldMSAThinSliceGradeID", SqlDbType.BigInt).Value = lngfldMSAThinSliceGradeID
						' The active flag is nullable, unlike the enter-pieces and use-expiry
						' flags that follow. It can therefore be written as NULL, which is neither
						' true nor false when the column is later read.
						If blnfldProductActive Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductActive", SqlDbType.Bit).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductActive", SqlDbType.Bit).Value = blnfldProductActive
						End If
						' The enter-pieces flag is a plain Boolean bound straight to Bit, so it is
						' always 0 or 1.
						scmdUpdate.Parameters.Add("@fldProductEnterPieces", SqlDbType.Bit).Value = blnfldProductEnterPieces
						If decfldProductPrice Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductPrice", SqlDbType.Money).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductPrice", SqlDbType.Money).Value = decfldProductPrice
						End If
						' Like the enter-pieces flag, the use-expiry flag is non-nullable and is
						' always written as 0 or 1.
						scmdUpdate.Parameters.Add("@fldProductUseExpiry", SqlDbType.Bit).Value = blnfldProductUseExpiry
						' Tare weight uses the same Money binding as the other weights, so it
						' shares the same four-decimal limit.
						If decfldProductTareWeight Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductTareWeight", SqlDbType.Money).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductTareWeight", SqlDbType.Money).Value = decfldProductTareWeight
						End If
						' The type ID is an Int here, while the category and location IDs further
						' down are BigInt. Each follows its own column's type.
						If intfldProductTypeID Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = intfldProductTypeID
						End If
						If blnfldProductTax Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductTax", SqlDbType.Bit).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductTax", SqlDbType.Bit).Value = blnfldProductTax
						End If
						If blnfldProductWeightBase Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductWeightBase", SqlDbType.Bit).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductWeightBase", SqlDbType.Bit).Value = blnfldProductWeightBase
						End If
						' The species code is a Short sent as SmallInt, the same binding as the
						' MSA grade above.
						If shtfldSpecieCode Is Nothing Then
							scmdUpdate.Parameters.Add("@fldSpecieCode", SqlDbType.SmallInt).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldSpecieCode", SqlDbType.SmallInt).Value = shtfldSpecieCode
						End If
						If strfldProductPackage Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductPackage", SqlDbType.VarChar).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductPackage", SqlDbType.VarChar).Value = strfldProductPackage
						End If
						If strfldProductGrade Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductGrade", SqlDbType.VarChar).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductGrade", SqlDbType.VarChar).Value = strfldProductGrade
						End If
						If strfldProductAccountingCode Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductAccountingCode", SqlDbType.VarChar).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductAccountingCode", SqlDbType.VarChar).Value = strfldProductAccountingCode
						End If
						' The stock level figures from here on, the minimum, level, maximum and
						' their second variants, are all bound as Money. Each is independent, and
						' no ordering between minimum and maximum is enforced here.
						If decfldProductMinLevel Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductMinLevel", SqlDbType.Money).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductMinLevel", SqlDbType.Money).Value = decfldProductMinLevel
						End If
						If decfldProductValue Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductValue", SqlDbType.Money).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductValue", SqlDbType.Money).Value = decfldProductValue
						End If
						If decfldProductLevel Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductLevel", SqlDbType.Money).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductLevel", SqlDbType.Money).Value = decfldProductLevel
						End If
						' The piece count is an Int, so fractional counts cannot be passed. The
						' related packet and packed amounts further down are Money and can hold
						' fractions.
						If intfldProductPieces Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductPieces", SqlDbType.Int).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductPieces", SqlDbType.Int).Value = intfldProductPieces
						End If
						If decfldProductLevelWeight Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductLevelWeight", SqlDbType.Money).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductLevelWeight", SqlDbType.Money).Value = decfldProductLevelWeight
						End If
						If decfldProductMaxLevel2 Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductMaxLevel2", SqlDbType.Money).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductMaxLevel2", SqlDbType.Money).Value = decfldProductMaxLevel2
						End If
						' SqlDbType.DateTime maps to SQL datetime, which has a narrower range than
						' .NET DateTime. A value below that range, such as DateTime.MinValue,
						' makes execution fail rather than being clamped. Its time part is stored
						' to about three milliseconds.
						If dtfldProductLastWarning Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductLastWarning", SqlDbType.DateTime).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductLastWarning", SqlDbType.DateTime).Value = dtfldProductLastWarning
						End If
						If blnfldProductTriger Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductTriger", SqlDbType.Bit).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductTriger", SqlDbType.Bit).Value = blnfldProductTriger
						End If
						If blnfldProductNonInventory Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductNonInventory", SqlDbType.Bit).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductNonInventory", SqlDbType.Bit).Value = blnfldProductNonInventory
						End If
						' The last-print time binds the same way as the last-warning time, with
						' the same range and precision limits.
						If dtfldProductLastPrint Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductLastPrint", SqlDbType.DateTime).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductLastPrint", SqlDbType.DateTime).Value = dtfldProductLastPrint
						End If
						' Both level-days columns take free text and are stored exactly as passed,
						' with no parsing or validation.
						If strfldProductLevelDays2 Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductLevelDays2", SqlDbType.VarChar).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductLevelDays2", SqlDbType.VarChar).Value = strfldProductLevelDays2
						End If
						If strfldProductLevelDays Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductLevelDays", SqlDbType.VarChar).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductLevelDays", SqlDbType.VarChar).Value = strfldProductLevelDays
						End If
						If decfldProductMaxLevel Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductMaxLevel", SqlDbType.Money).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductMaxLevel", SqlDbType.Money).Value = decfldProductMaxLevel
						End If
						If decfldProductMinLevel2 Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductMinLevel2", SqlDbType.Money).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductMinLevel2", SqlDbType.Money).Value = decfldProductMinLevel2
						End If
						If blnfldProductCounter Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductCounter", SqlDbType.Bit).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductCounter", SqlDbType.Bit).Value = blnfldProductCounter
						End If
						If intfldProductShelfSize Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductShelfSize", SqlDbType.Int).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductShelfSize", SqlDbType.Int).Value = intfldProductShelfSize
						End If
						If intfldProductPicked Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductPicked", SqlDbType.Int).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductPicked", SqlDbType.Int).Value = intfldProductPicked
						End If
						' The location ID is a nullable Long, so unlike the grade IDs above it can
						' be cleared to NULL.
						If lngfldProductLocationID Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductLocationID", SqlDbType.BigInt).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductLocationID", SqlDbType.BigInt).Value = lngfldProductLocationID
						End If
						If strfldProductCustCode Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductCustCode", SqlDbType.VarChar).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductCustCode", SqlDbType.VarChar).Value = strfldProductCustCode
						End If
						If decfldProductPackets Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductPackets", SqlDbType.Money).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductPackets", SqlDbType.Money).Value = decfldProductPackets
						End If
						If decfldProductPacked Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductPacked", SqlDbType.Money).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductPacked", SqlDbType.Money).Value = decfldProductPacked
						End If
						' Allergens and ingredients are VarChar, which is not Unicode. Characters
						' outside the server's code page may not survive; only the label further
						' down is bound as NVarChar.
						If strfldProductNutritionAllergens Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductNutritionAllergens", SqlDbType.VarChar).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductNutritionAllergens", SqlDbType.VarChar).Value = strfldProductNutritionAllergens
						End If
						If strfldProductNutritionIngredients Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductNutritionIngredients", SqlDbType.VarChar).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductNutritionIngredients", SqlDbType.VarChar).Value = strfldProductNutritionIngredients
						End If
						' All nutrition amounts are Money. Each one is stored with at most four
						' decimal places and can be set to NULL individually.
						If decfldProductNutritionPotassium Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductNutritionPotassium", SqlDbType.Money).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductNutritionPotassium", SqlDbType.Money).Value = decfldProductNutritionPotassium
						End If
						If decfldProductNutritionSodium Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductNutritionSodium", SqlDbType.Money).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductNutritionSodium", SqlDbType.Money).Value = decfldProductNutritionSodium
						End If
						If decfldProductNutritionSugars Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductNutritionSugars", SqlDbType.Money).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductNutritionSugars", SqlDbType.Money).Value = decfldProductNutritionSugars
						End If
						If decfldProductNutritionCarbTotal Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductNutritionCarbTotal", SqlDbType.Money).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductNutritionCarbTotal", SqlDbType.Money).Value = decfldProductNutritionCarbTotal
						End If
						If decfldProductNutritionFat Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductNutritionFat", SqlDbType.Money).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductNutritionFat", SqlDbType.Money).Value = decfldProductNutritionFat
						End If
						If decfldProductNutritionProtein Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductNutritionProtein", SqlDbType.Money).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductNutritionProtein", SqlDbType.Money).Value = decfldProductNutritionProtein
						End If
						If decfldProductNutritionEnergy Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductNutritionEnergy", SqlDbType.Money).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductNutritionEnergy", SqlDbType.Money).Value = decfldProductNutritionEnergy
						End If
						If decfldProductNutritionSize Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductNutritionSize", SqlDbType.Money).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductNutritionSize", SqlDbType.Money).Value = decfldProductNutritionSize
						End If
						If decfldProductNutritionServes Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductNutritionServes", SqlDbType.Money).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductNutritionServes", SqlDbType.Money).Value = decfldProductNutritionServes
						End If
						' The category ID is BigInt and nullable. Nothing leaves the product
						' without a category rather than storing 0.
						If lngfldProductCategoryID Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductCategoryID", SqlDbType.BigInt).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductCategoryID", SqlDbType.BigInt).Value = lngfldProductCategoryID
						End If
						If decfldProductNutritionFatTotal Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductNutritionFatTotal", SqlDbType.Money).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductNutritionFatTotal", SqlDbType.Money).Value = decfldProductNutritionFatTotal
						End If
						' Custom fields 3, 2 and 1 are bound in that order to match their
						' placement in the SET list. Order does not affect binding because
						' parameters are matched by name.
						If strfldProductCustom3 Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductCustom3", SqlDbType.VarChar).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductCustom3", SqlDbType.VarChar).Value = strfldProductCustom3
						End If
						If strfldProductCustom2 Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductCustom2", SqlDbType.VarChar).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductCustom2", SqlDbType.VarChar).Value = strfldProductCustom2
						End If
						If strfldProductCustom1 Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductCustom1", SqlDbType.VarChar).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductCustom1", SqlDbType.VarChar).Value = strfldProductCustom1
						End If
						If strfldProductCustomText2 Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductCustomText2", SqlDbType.VarChar).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductCustomText2", SqlDbType.VarChar).Value = strfldProductCustomText2
						End If
						If strfldProductCustomText1 Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductCustomText1", SqlDbType.VarChar).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductCustomText1", SqlDbType.VarChar).Value = strfldProductCustomText1
						End If
						If decfldProductPackedWeight Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductPackedWeight", SqlDbType.Money).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductPackedWeight", SqlDbType.Money).Value = decfldProductPackedWeight
						End If
						' The retail cost and retail prices 1 to 6 are separate Money columns.
						' Prices 7 to 10 are bound further down and follow the same null rule.
						If decfldPriceRetailCost Is Nothing Then
							scmdUpdate.Parameters.Add("@fldPriceRetailCost", SqlDbType.Money).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldPriceRetailCost", SqlDbType.Money).Value = decfldPriceRetailCost
						End If
						If decfldPriceRetailPrice1 Is Nothing Then
							scmdUpdate.Parameters.Add("@fldPriceRetailPrice1", SqlDbType.Money).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldPriceRetailPrice1", SqlDbType.Money).Value = decfldPriceRetailPrice1
						End If
						If decfldPriceRetailPrice2 Is Nothing Then
							scmdUpdate.Parameters.Add("@fldPriceRetailPrice2", SqlDbType.Money).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldPriceRetailPrice2", SqlDbType.Money).Value = decfldPriceRetailPrice2
						End If
						If decfldPriceRetailPrice3 Is Nothing Then
							scmdUpdate.Parameters.Add("@fldPriceRetailPrice3", SqlDbType.Money).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldPriceRetailPrice3", SqlDbType.Money).Value = decfldPriceRetailPrice3
						End If
						If decfldPriceRetailPrice4 Is Nothing Then
							scmdUpdate.Parameters.Add("@fldPriceRetailPrice4", SqlDbType.Money).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldPriceRetailPrice4", SqlDbType.Money).Value = decfldPriceRetailPrice4
						End If
						If decfldPriceRetailPrice5 Is Nothing Then
							scmdUpdate.Parameters.Add("@fldPriceRetailPrice5", SqlDbType.Money).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldPriceRetailPrice5", SqlDbType.Money).Value = decfldPriceRetailPrice5
						End If
						If decfldPriceRetailPrice6 Is Nothing Then
							scmdUpdate.Parameters.Add("@fldPriceRetailPrice6", SqlDbType.Money).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldPriceRetailPrice6", SqlDbType.Money).Value = decfldPriceRetailPrice6
						End If
						' The retail-ready description and package are optional text, sent as NULL
						' when Nothing.
						If strfldProductRetailReadyDescription Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductRetailReadyDescription", SqlDbType.VarChar).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductRetailReadyDescription", SqlDbType.VarChar).Value = strfldProductRetailReadyDescription
						End If
						If strfldProductRetailReadyPackage Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductRetailReadyPackage", SqlDbType.VarChar).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductRetailReadyPackage", SqlDbType.VarChar).Value = strfldProductRetailReadyPackage
						End If
						' The picked target is an Int count, while its companion target weight on
						' the next branch is Money.
						If intfldProductPickedTarget Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductPickedTarget", SqlDbType.Int).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductPickedTarget", SqlDbType.Int).Value = intfldProductPickedTarget
						End If
						If decfldProductPickedTargetWeight Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductPickedTargetWeight", SqlDbType.Money).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductPickedTargetWeight", SqlDbType.Money).Value = decfldProductPickedTargetWeight
						End If
						If decfldProductRetailReadyFixWeight Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductRetailReadyFixWeight", SqlDbType.Money).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductRetailReadyFixWeight", SqlDbType.Money).Value = decfldProductRetailReadyFixWeight
						End If
						' The pieces-dependent flag is nullable, so like the active flag it has
						' three possible stored states.
						If blnfldProductPiecesDependent Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductPiecesDependent", SqlDbType.Bit).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductPiecesDependent", SqlDbType.Bit).Value = blnfldProductPiecesDependent
						End If
						' Retail prices 7 to 10 complete the ten-price set started above and use
						' the same Money binding.
						If decfldPriceRetailPrice7 Is Nothing Then
							scmdUpdate.Parameters.Add("@fldPriceRetailPrice7", SqlDbType.Money).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldPriceRetailPrice7", SqlDbType.Money).Value = decfldPriceRetailPrice7
						End If
						If decfldPriceRetailPrice8 Is Nothing Then
							scmdUpdate.Parameters.Add("@fldPriceRetailPrice8", SqlDbType.Money).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldPriceRetailPrice8", SqlDbType.Money).Value = decfldPriceRetailPrice8
						End If
						If decfldPriceRetailPrice9 Is Nothing Then
							scmdUpdate.Parameters.Add("@fldPriceRetailPrice9", SqlDbType.Money).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldPriceRetailPrice9", SqlDbType.Money).Value = decfldPriceRetailPrice9
						End If
						If decfldPriceRetailPrice10 Is Nothing Then
							scmdUpdate.Parameters.Add("@fldPriceRetailPrice10", SqlDbType.Money).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldPriceRetailPrice10", SqlDbType.Money).Value = decfldPriceRetailPrice10
						End If
						If blnfldProductHideReplenishment Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductHideReplenishment", SqlDbType.Bit).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductHideReplenishment", SqlDbType.Bit).Value = blnfldProductHideReplenishment
						End If
						' Warning days is an Int count. Nothing stores NULL rather than zero.
						If intfldProductWarningDays Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductWarningDays", SqlDbType.Int).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductWarningDays", SqlDbType.Int).Value = intfldProductWarningDays
						End If
						If blnfldProductFrozen Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductFrozen", SqlDbType.Bit).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductFrozen", SqlDbType.Bit).Value = blnfldProductFrozen
						End If
						If blnfldProductExport Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductExport", SqlDbType.Bit).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductExport", SqlDbType.Bit).Value = blnfldProductExport
						End If
						' These two grade IDs are plain Long arguments like the six earlier ones,
						' so they are always written as numbers and never as NULL.
						scmdUpdate.Parameters.Add("@fldMSAShabuShabuGradeID", SqlDbType.BigInt).Value = lngfldMSAShabuShabuGradeID
						scmdUpdate.Parameters.Add("@fldMSAYakinikuGradeID", SqlDbType.BigInt).Value = lngfldMSAYakinikuGradeID
						' The sync flag is a nullable Boolean and is written as NULL, 0 or 1.
						If blnProductIsSynch Is Nothing Then
							scmdUpdate.Parameters.Add("@ProductIsSynch", SqlDbType.Bit).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@ProductIsSynch", SqlDbType.Bit).Value = blnProductIsSynch
						End If
						' The label is the only text bound as NVarChar, so it is sent as Unicode
						' and keeps characters that the VarChar fields above could lose.
						If strProductLabel Is Nothing Then
							scmdUpdate.Parameters.Add("@ProductLabel", SqlDbType.NVarChar).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@ProductLabel", SqlDbType.NVarChar).Value = strProductLabel
						End If
						' These two prices use SqlDbType.Decimal rather than Money. With no
						' Precision or Scale set, SqlClient takes them from the value passed, so a
						' value like 3.5 is sent as it is and the server column's own scale
						' decides what is stored.
						If decProductMinPrice Is Nothing Then
							scmdUpdate.Parameters.Add("@ProductMinPrice", SqlDbType.Decimal).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@ProductMinPrice", SqlDbType.Decimal).Value = decProductMinPrice
						End If
						If decProductPrice2 Is Nothing Then
							scmdUpdate.Parameters.Add("@ProductPrice2", SqlDbType.Decimal).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@ProductPrice2", SqlDbType.Decimal).Value = decProductPrice2
						End If
						' Custom fields 4 and 5 follow the same null rule as custom fields 1 to 3.
						If strfldProductCustom4 Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductCustom4", SqlDbType.VarChar).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductCustom4", SqlDbType.VarChar).Value = strfldProductCustom4
						End If
						If strfldProductCustom5 Is Nothing Then
							scmdUpdate.Parameters.Add("@fldProductCustom5", SqlDbType.VarChar).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@fldProductCustom5", SqlDbType.VarChar).Value = strfldProductCustom5
						End If
						' Both colour values are bound as fixed-length Char. SqlClient sizes the
						' parameter from the string, and a fixed-width column pads a shorter value
						' with spaces on storage.
						If strProductPosForeColor Is Nothing Then
							scmdUpdate.Parameters.Add("@ProductPosForeColor", SqlDbType.[Char]).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@ProductPosForeColor", SqlDbType.[Char]).Value = strProductPosForeColor
						End If
						If strProductPosBackColor Is Nothing Then
							scmdUpdate.Parameters.Add("@ProductPosBackColor", SqlDbType.[Char]).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@ProductPosBackColor", SqlDbType.[Char]).Value = strProductPosBackColor
						End If
						' The sort order is a nullable Int, so Nothing stores NULL rather than a
						' position of 0.
						If intProductPosSortOrder Is Nothing Then
							scmdUpdate.Parameters.Add("@ProductPosSortOrder", SqlDbType.Int).Value = DBNull.Value
						Else
							scmdUpdate.Parameters.Add("@ProductPosSortOrder", SqlDbType.Int).Value = intProductPosSortOrder
						End If
						' The number of affected rows is not checked. If no row has this product
						' code, the statement updates nothing and the method returns normally, so
						' callers cannot tell from here whether the product existed.
						scmdUpdate.ExecuteNonQuery()

				End Using

			Catch x As System.Threading.ThreadAbortException
				' A thread abort is caught on its own before the general handler. It is recorded
				' and then passed on unchanged instead of being wrapped. Moving this catch below
				' the generic one would let the Exception clause catch it first.
				objPerformance.Exception(x)
				' A bare Throw rethrows the same exception object and keeps its original stack
				' trace.
				Throw
			Catch x As Exception
				' Every other failure, including timeouts, SQL errors and binding errors such as
				' an unsupplied parameter, is recorded on the trace object first.
				objPerformance.Exception(x)
				' The exception is wrapped in an ApplicationException whose message names this
				' method and the PRODUCT table, followed by the original message. The original is
				' kept as InnerException, so callers can still inspect the underlying
				' SqlException.
				Throw New ApplicationException("clsDbPRODUCT.Update: Error updating record in table ""PRODUCT"": " & x.Message, x)
			End Try
		End Using
	End Sub

End Class
