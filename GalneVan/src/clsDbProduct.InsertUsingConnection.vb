Option Explicit On
Option Strict On

Imports System.Data.SqlClient

Imports Valtatia.Logging

Partial Public NotInheritable Class clsDbProduct

#Region "Database Form Functions"

#Region "Insert"

	''' <summary>
	''' Inserts one Product row from the arguments, one argument per column. Nullable and string
	''' arguments without a value become NULL. The barcode, the MSA grade IDs and three flags are
	''' always written as given. No key is returned. Related values such as min and max weight are
	''' not compared here.
	''' </summary>
	Friend Shared Sub Insert(ByVal scConnection As SqlConnection,
																		 strfldProductCode As String,
																		 lngfldProductEANBarcode As Long,
																		 strfldProductGeneralStatement As String,
																		 strfldProductDescription As String,
																		 decfldProductFixWeight As Nullable(Of Decimal),
																		 decfldProductMinWeight As Nullable(Of Decimal),
																		 decfldProductMaxWeight As Nullable(Of Decimal),
																		 shtfldProductMSAGrade As Nullable(Of Int16),
																		 strfldProductHungStyle As String,
																		 lngfldMSAGrillGradeID As Long,
																		 lngfldMSACornGradeID As Long,
																		 lngfldMSARoastGradeID As Long,
																		 lngfldMSAStirFryGradeID As Long,
																		 lngfldMSASlowCookGradeID As Long,
																		 lngfldMSAThinSliceGradeID As Long,
																		 blnfldProductActive As Boolean,
																		 blnfldProductEnterPieces As Boolean,
																		 decfldProductPrice As Nullable(Of Decimal),
																		 blnfldProductUseExpiry As Boolean,
																		 decfldProductTareWeight As Nullable(Of Decimal),
																		 intfldProductTypeID As Nullable(Of Int32),
																		 blnfldProductTax As Nullable(Of Boolean),
																		 blnfldProductWeightBase As Nullable(Of Boolean),
																		 shtfldSpecieCode As Nullable(Of Int16),
																		 strfldProductPackage As String,
																		 strfldProductGrade As String,
																		 strfldProductAccountingCode As String,
																		 decfldProductMinLevel As Nullable(Of Decimal),
																		 decfldProductValue As Nullable(Of Decimal),
																		 decfldProductLevel As Nullable(Of Decimal),
																		 intfldProductPieces As Nullable(Of Int32),
																		 decfldProductMinLevel2 As Nullable(Of Decimal),
																		 decfldProductMaxLevel As Nullable(Of Decimal),
																		 strfldProductLevelDays As String,
																		 strfldProductLevelDays2 As String,
																		 dtfldProductLastPrint As Nullable(Of DateTime),
																		 blnfldProductTriger As Nullable(Of Boolean),
																		 dtfldProductLastWarning As Nullable(Of DateTime),
																		 decfldProductMaxLevel2 As Nullable(Of Decimal),
																		 decfldProductLevelWeight As Nullable(Of Decimal),
																		 blnfldProductCounter As Nullable(Of Boolean),
																		 intfldProductShelfSize As Nullable(Of Int32),
																		 intfldProductPicked As Nullable(Of Int32),
																		 lngfldProductLocationID As Nullable(Of Int64),
																		 strfldProductCustCode As String,
																		 blnfldProductNonInventory As Nullable(Of Boolean),
																		 decfldProductPackets As Nullable(Of Decimal),
																		 decfldProductPacked As Nullable(Of Decimal),
																		 decfldProductPackedWeight As Nullable(Of Decimal),
																		 strfldProductNutritionAllergens As String,
																		 strfldProductNutritionIngredients As String,
																		 decfldProductNutritionPotassium As Nullable(Of Decimal),
																		 decfldProductNutritionSodium As Nullable(Of Decimal),
																		 decfldProductNutritionSugars As Nullable(Of Decimal),
																		 decfldProductNutritionCarbTotal As Nullable(Of Decimal),
																		 decfldProductNutritionFat As Nullable(Of Decimal),
																		 decfldProductNutritionFatTotal As Nullable(Of Decimal),
																		 decfldProductNutritionProtein As Nullable(Of Decimal),
																		 decfldProductNutritionEnergy As Nullable(Of Decimal),
																		 decfldProductNutritionSize As Nullable(Of Decimal),
																		 decfldProductNutritionServes As Nullable(Of Decimal),
																		 lngfldProductCategoryID As Nullable(Of Int64),
																		 strfldProductCustom1 As String,
																		 strfldProductCustom2 As String,
																		 strfldProductCustom3 As String,
																		 strfldProductCustomText1 As String,
																		 strfldProductCustomText2 As String,
																		 strfldProductRetailReadyPackage As String,
																		 decfldPriceRetailCost As Nullable(Of Decimal),
																		 decfldPriceRetailPrice1 As Nullable(Of Decimal),
																		 decfldPriceRetailPrice2 As Nullable(Of Decimal),
																		 decfldPriceRetailPrice3 As Nullable(Of Decimal),
																		 decfldPriceRetailPrice4 As Nullable(Of Decimal),
																		 decfldPriceRetailPrice5 As Nullable(Of Decimal),
																		 decfldPriceRetailPrice6 As Nullable(Of Decimal),
																		 strfldProductRetailReadyDescription As String,
																		 intfldProductPickedTarget As Nullable(Of Int32),
																		 decfldProductPickedTargetWeight As Nullable(Of Decimal),
																		 decfldProductRetailReadyFixWeight As Nullable(Of Decimal),
																		 blnfldProductPiecesDependent As Nullable(Of Boolean),
																		 decfldPriceRetailPrice7 As Nullable(Of Decimal),
																		 decfldPriceRetailPrice8 As Nullable(Of Decimal),
																		 decfldPriceRetailPrice9 As Nullable(Of Decimal),
																		 decfldPriceRetailPrice10 As Nullable(Of Decimal),
																		 blnfldProductHideReplenishment As Nullable(Of Boolean),
																		 intfldProductWarningDays As Nullable(Of Int32),
																		 lngfldMSAShabuShabuGradeID As Long,
																		 lngfldMSAYakinikuGradeID As Long,
																		 blnfldProductFrozen As Nullable(Of Boolean),
																		 blnfldProductExport As Nullable(Of Boolean),
																		 strfldProductCustom4 As String,
																		 strfldProductCustom5 As String,
																		 blnProductIsSynch As Nullable(Of Boolean),
																		 strProductLabel As String,
																		 decProductPrice2 As Nullable(Of Decimal),
																		 strProductPosForeColor As String,
																		 strProductPosBackColor As String,
																		 intProductPosSortOrder As Nullable(Of Int32),
																		 decProductMinPrice As Nullable(Of Decimal))

		' The trace object encloses the whole Try block. Exceptions are therefore handed to it
		' before it is disposed, and it is disposed on every exit path.
		Using objTrace As GalneVan.modPerformance.TraceObject = New GalneVan.modPerformance.TraceObject
			' Everything from building the statement to ExecuteNonQuery runs inside this Try, so a
			' failure while adding parameters and a failure reported by the server reach the same
			' catch clauses. The statement text is made only of string literals. No argument is
			' ever joined into it, and each value reaches the server solely through a named
			' parameter. The method checks no argument itself, so any range, uniqueness or key
			' rule the table defines surfaces here as a SqlException.
			Try
				' The column list and the VALUES list are matched by position. A column added,
				' removed or moved in one list must change at the same place in the other.
				' Parameters bind by name, so the order of the Parameters.Add calls below does not
				' matter. Every name used in VALUES must still be added exactly once, or the
				' statement fails.
				Dim strSQL As String = _
					"INSERT INTO [Product] " & _
					"([fldProductCode], " & _
															"[fldProductEANBarcode], " & _
															"[fldProductGeneralStatement], " & _
															"[fldProductDescription], " & _
															"[fldProductFixWeight], " & _
															"[fldProductMinWeight], " & _
															"[fldProductMaxWeight], " & _
															"[fldProductMSAGrade], " & _
															"[fldProductHungStyle], " & _
															"[fldMSAGrillGradeID], " & _
															"[fldMSACornGradeID], " & _
															"[fldMSARoastGradeID], " & _
															"[fldMSAStirFryGradeID], " & _
															"[fldMSASlowCookGradeID], " & _
															"[fldMSAThinSliceGradeID], " & _
															"[fldProductActive], " & _
															"[fldProductEnterPieces], " & _
															"[fldProductPrice], " & _
															"[fldProductUseExpiry], " & _
															"[fldProductTareWeight], " & _
															"[fldProductTypeID], " & _
															"[fldProductTax], " & _
															"[fldProductWeightBase], " & _
															"[fldSpecieCode], " & _
															"[fldProductPackage], " & _
															"[fldProductGrade], " & _
															"[fldProductAccountingCode], " & _
															"[fldProductMinLevel], " & _
															"[fldProductValue], " & _
															"[fldProductLevel], " & _
															"[fldProductPieces], " & _
															"[fldProductMinLevel2], " & _
															"[fldProductMaxLevel], " & _
															"[fldProductLevelDays], " & _
															"[fldProductLevelDays2], " & _
															"[fldProductLastPrint], " & _
															"[fldProductTriger], " & _
															"[fldProductLastWarning], " & _
															"[fldProductMaxLevel2], " & _
															"[fldProductLevelWeight], " & _
															"[fldProductCounter], " & _
															"[fldProductShelfSize], " & _
															"[fldProductPicked], " & _
															"[fldProductLocationID], " & _
															"[fldProductCustCode], " & _
															"[fldProductNonInventory], " & _
															"[fldProductPackets], " & _
															"[fldProductPacked], " & _
															"[fldProductPackedWeight], " & _
															"[fldProductNutritionAllergens], " & _
															"[fldProductNutritionIngredients], " & _
															"[fldProductNutritionPotassium], " & _
															"[fldProductNutritionSodium], " & _
															"[fldProductNutritionSugars], " & _
															"[fldProductNutritionCarbTotal], " & _
															"[fldProductNutritionFat], " & _
															"[fldProductNutritionFatTotal], " & _
															"[fldProductNutritionProtein], " & _
															"[fldProductNutritionEnergy], " & _
															"[fldProductNutritionSize], " & _
															"[fldProductNutritionServes], " & _
															"[fldProductCategoryID], " & _
															"[fldProductCustom1], " & _
															"[fldProductCustom2], " & _
															"[fldProductCustom3], " & _
															"[fldProductCustomText1], " & _
															"[fldProductCustomText2], " & _
															"[fldProductRetailReadyPackage], " & _
															"[fldPriceRetailCost], " & _
															"[fldPriceRetailPrice1], " & _
															"[fldPriceRetailPrice2], " & _
															"[fldPriceRetailPrice3], " & _
															"[fldPriceRetailPrice4], " & _
															"[fldPriceRetailPrice5], " & _
															"[fldPriceRetailPrice6], " & _
															"[fldProductRetailReadyDescription], " & _
															"[fldProductPickedTarget], " & _
															"[fldProductPickedTargetWeight], " & _
															"[fldProductRetailReadyFixWeight], " & _
															"[fldProductPiecesDependent], " & _
															"[fldPriceRetailPrice7], " & _
															"[fldPriceRetailPrice8], " & _
															"[fldPriceRetailPrice9], " & _
															"[fldPriceRetailPrice10], " & _
															"[fldProductHideReplenishment], " & _
															"[fldProductWarningDays], " & _
															"[fldMSAShabuShabuGradeID], " & _
															"[fldMSAYakinikuGradeID], " & _
															"[fldProductFrozen], " & _
															"[fldProductExport], " & _
															"[fldProductCustom4], " & _
															"[fldProductCustom5], " & _
															"[ProductIsSynch], " & _
															"[ProductLabel], " & _
															"[ProductPrice2], " & _
															"[ProductPosForeColor], " & _
															"[ProductPosBackColor], " & _
															"[ProductPosSortOrder], " & _
															"[ProductMinPrice]) " & _
					"VALUES " & _
					"(@fldProductCode, " & _
						"@fldProductEANBarcode, " & _
						"@fldProductGeneralStatement, " & _
						"@fldProductDescription, " & _
						"@fldProductFixWeight, " & _
						"@fldProductMinWeight, " & _
						"@fldProductMaxWeight, " & _
						"@fldProductMSAGrade, " & _
						"@fldProductHungStyle, " & _
						"@fldMSAGrillGradeID, " & _
						"@fldMSACornGradeID, " & _
						"@fldMSARoastGradeID, " & _
						"@fldMSAStirFryGradeID, " & _
						"@fldMSASlowCookGradeID, " & _
						"@fldMSAThinSliceGradeID, " & _
						"@fldProductActive, " & _
						"@fldProductEnterPieces, " & _
						"@fldProductPrice, " & _
						"@fldProductUseExpiry, " & _
						"@fldProductTareWeight, " & _
						"@fldProductTypeID, " & _
						"@fldProductTax, " & _
						"@fldProductWeightBase, " & _
						"@fldSpecieCode, " & _
						"@fldProductPackage, " & _
						"@fldProductGrade, " & _
						"@fldProductAccountingCode, " & _
						"@fldProductMinLevel, " & _
						"@fldProductValue, " & _
						"@fldProductLevel, " & _
						"@fldProductPieces, " & _
						"@fldProductMinLevel2, " & _
						"@fldProductMaxLevel, " & _
						"@fldProductLevelDays, " & _
						"@fldProductLevelDays2, " & _
						"@fldProductLastPrint, " & _
						"@fldProductTriger, " & _
						"@fldProductLastWarning, " & _
						"@fldProductMaxLevel2, " & _
						"@fldProductLevelWeight, " & _
						"@fldProductCounter, " & _
						"@fldProductShelfSize, " & _
						"@fldProductPicked, " & _
						"@fldProductLocationID, " & _
						"@fldProductCustCode, " & _
						"@fldProductNonInventory, " & _
						"@fldProductPackets, " & _
						"@fldProductPacked, " & _
						"@fldProductPackedWeight, " & _
						"@fldProductNutritionAllergens, " & _
						"@fldProductNutritionIngredients, " & _
						"@fldProductNutritionPotassium, " & _
						"@fldProductNutritionSodium, " & _
						"@fldProductNutritionSugars, " & _
						"@fldProductNutritionCarbTotal, " & _
						"@fldProductNutritionFat, " & _
						"@fldProductNutritionFatTotal, " & _
						"@fldProductNutritionProtein, " & _
						"@fldProductNutritionEnergy, " & _
						"@fldProductNutritionSize, " & _
						"@fldProductNutritionServes, " & _
						"@fldProductCategoryID, " & _
						"@fldProductCustom1, " & _
						"@fldProductCustom2, " & _
						"@fldProductCustom3, " & _
						"@fldProductCustomText1, " & _
						"@fldProductCustomText2, " & _
						"@fldProductRetailReadyPackage, " & _
						"@fldPriceRetailCost, " & _
						"@fldPriceRetailPrice1, " & _
						"@fldPriceRetailPrice2, " & _
						"@fldPriceRetailPrice3, " & _
						"@fldPriceRetailPrice4, " & _
						"@fldPriceRetailPrice5, " & _
						"@fldPriceRetailPrice6, " & _
						"@fldProductRetailReadyDescription, " & _
						"@fldProductPickedTarget, " & _
						"@fldProductPickedTargetWeight, " & _
						"@fldProductRetailReadyFixWeight, " & _
						"@fldProductPiecesDependent, " & _
						"@fldPriceRetailPrice7, " & _
						"@fldPriceRetailPrice8, " & _
						"@fldPriceRetailPrice9, " & _
						"@fldPriceRetailPrice10, " & _
						"@fldProductHideReplenishment, " & _
						"@fldProductWarningDays, " & _
						"@fldMSAShabuShabuGradeID, " & _
						"@fldMSAYakinikuGradeID, " & _
						"@fldProductFrozen, " & _
						"@fldProductExport, " & _
						"@fldProductCustom4, " & _
						"@fldProductCustom5, " & _
						"@ProductIsSynch, " & _
						"@ProductLabel, " & _
						"@ProductPrice2, " & _
						"@ProductPosForeColor, " & _
						"@ProductPosBackColor, " & _
						"@ProductPosSortOrder, " & _
						"@ProductMinPrice)"
				' The connection belongs to the caller and must already be open; this method
				' neither opens nor closes it. The command is disposed here on success and on
				' failure.
				Using scCommand As New SqlCommand(strSQL, scConnection)
					' Sixty seconds is double the 30-second SqlCommand default. Past that limit
					' the insert is cancelled and reaches the general catch as a timeout error.
					scCommand.CommandTimeout = 60

					' Code, general statement and description are passed straight through with no
					' Nothing check, unlike the optional strings further down. An empty string is
					' stored as empty text. Nothing leaves the parameter unsupplied, and the
					' insert fails.
					scCommand.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = strfldProductCode
					' The barcode is sent as a number, so leading zeros are not kept:
					' 0012345678905 is stored as 12345678905. The argument is not nullable, so
					' zero is stored as 0 and never as NULL. BigInt holds up to 18 digits for any
					' value, so every 13-digit EAN fits.
					scCommand.Parameters.Add("@fldProductEANBarcode", SqlDbType.BigInt).Value = lngfldProductEANBarcode
					' Adding a parameter whose Value is Nothing does not fail at this point. The
					' missing value is only reported when ExecuteNonQuery runs. A Nothing code,
					' general statement or description therefore shows up as an
					' ApplicationException from the general catch, with the SqlException kept
					' inside it. A caller copying blank form fields must pass an empty string for
					' these three.
					scCommand.Parameters.Add("@fldProductGeneralStatement", SqlDbType.VarChar).Value = strfldProductGeneralStatement
					' The three required strings are bound directly, so their parameter holds
					' either a String or Nothing and never DBNull. This method therefore never
					' writes NULL into these columns: the call either stores text or fails.
					scCommand.Parameters.Add("@fldProductDescription", SqlDbType.VarChar).Value = strfldProductDescription
					' Every nullable argument follows this pattern and sends DBNull.Value when it
					' has no value. SqlClient does not read a parameter whose Value is Nothing as
					' NULL. It treats that parameter as not supplied, and the statement fails.
					' Both branches add the same name and type, so the SQL text sees one parameter
					' either way.
					If (Not decfldProductFixWeight.HasValue) Then
						' Assigning a Nullable(Of Decimal) to the Object-typed Value boxes its
						' inner Decimal when HasValue is True, but boxes to Nothing when it is
						' False. Passing the nullable straight through would land in the
						' unsupplied-parameter case, which is why each nullable argument gets an
						' explicit DBNull branch instead of a single assignment.
						scCommand.Parameters.Add("@fldProductFixWeight", SqlDbType.Money).Value = DBNull.Value
					Else
						' Money keeps at most four decimal places, so a weight of 1.23456 cannot
						' be stored exactly. Values beyond about plus or minus 922 trillion make
						' the command fail. The same limits apply to every Money parameter below,
						' including counts such as packets and packed, stock levels and nutrition
						' values.
						scCommand.Parameters.Add("@fldProductFixWeight", SqlDbType.Money).Value = decfldProductFixWeight
					End If
					' Fixed, minimum and maximum weight each test only their own HasValue, so any
					' combination is written as received. A fixed weight of 2.5 with both limits
					' unset stores 2.5, NULL, NULL. A minimum of 5 with a maximum of 2 is stored
					' unchanged unless the table itself rejects it.
					If (Not decfldProductMinWeight.HasValue) Then
						scCommand.Parameters.Add("@fldProductMinWeight", SqlDbType.Money).Value = DBNull.Value
					Else
						' The boxed Decimal keeps its own scale, so 1.5 and 1.5000 are different
						' Decimal representations in .NET, yet both become the same Money value.
						' Trailing zeros therefore carry no meaning once stored.
						scCommand.Parameters.Add("@fldProductMinWeight", SqlDbType.Money).Value = decfldProductMinWeight
					End If
					If (Not decfldProductMaxWeight.HasValue) Then
						scCommand.Parameters.Add("@fldProductMaxWeight", SqlDbType.Money).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductMaxWeight", SqlDbType.Money).Value = decfldProductMaxWeight
					End If
					' Int16 arguments limit grade and species codes to the SmallInt range of
					' -32768 to 32767 before any data reaches the database.
					If (Not shtfldProductMSAGrade.HasValue) Then
						' The MSA grade argument is Nullable(Of Int16), so a caller holding an
						' Integer must convert it first. Option Strict forbids the implicit
						' narrowing, and CShort throws OverflowException for a value such as 40000
						' before this method is even entered.
						scCommand.Parameters.Add("@fldProductMSAGrade", SqlDbType.SmallInt).Value = DBNull.Value
					Else
						' SmallInt matches Int16 exactly, so no value that fits the argument can
						' be refused by the parameter conversion. Only a rule on the table itself
						' could reject it.
						scCommand.Parameters.Add("@fldProductMSAGrade", SqlDbType.SmallInt).Value = shtfldProductMSAGrade
					End If
					' Optional strings map Nothing to NULL. An empty string is stored as an empty
					' value, not NULL, so the two cases stay distinct in the table.
					If (strfldProductHungStyle Is Nothing) Then
						' The Is Nothing test, rather than String.IsNullOrEmpty, is what keeps an
						' empty hung style as an empty string. "" takes the Else branch and is
						' stored as "", and only Nothing becomes NULL. Changing the test to
						' IsNullOrEmpty would turn every blank field into NULL.
						scCommand.Parameters.Add("@fldProductHungStyle", SqlDbType.VarChar).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductHungStyle", SqlDbType.VarChar).Value = strfldProductHungStyle
					End If
					' The MSA grade IDs are plain Long values and are always stored as given, so a
					' zero is written as 0, never NULL. The ShabuShabu and Yakiniku grade IDs
					' further down follow the same rule.
					scCommand.Parameters.Add("@fldMSAGrillGradeID", SqlDbType.BigInt).Value = lngfldMSAGrillGradeID
					' BigInt matches Long exactly, so every grade ID the caller can pass reaches
					' its column unchanged, negative values included. Nothing here checks an ID
					' against any other table.
					scCommand.Parameters.Add("@fldMSACornGradeID", SqlDbType.BigInt).Value = lngfldMSACornGradeID
					scCommand.Parameters.Add("@fldMSARoastGradeID", SqlDbType.BigInt).Value = lngfldMSARoastGradeID
					scCommand.Parameters.Add("@fldMSAStirFryGradeID", SqlDbType.BigInt).Value = lngfldMSAStirFryGradeID
					scCommand.Parameters.Add("@fldMSASlowCookGradeID", SqlDbType.BigInt).Value = lngfldMSASlowCookGradeID
					scCommand.Parameters.Add("@fldMSAThinSliceGradeID", SqlDbType.BigInt).Value = lngfldMSAThinSliceGradeID
					' Active, EnterPieces and UseExpiry are non-nullable Booleans and always store
					' 1 or 0. The other bit columns in this method accept NULL.
					scCommand.Parameters.Add("@fldProductActive", SqlDbType.Bit).Value = blnfldProductActive
					' EnterPieces is bound straight from a Boolean, so False stores 0 rather than
					' NULL. A caller cannot leave this flag unknown through this method.
					scCommand.Parameters.Add("@fldProductEnterPieces", SqlDbType.Bit).Value = blnfldProductEnterPieces
					If (Not decfldProductPrice.HasValue) Then
						' With a price of 12.5, the parameter holds the Decimal 12.5 and the
						' column receives 12.5000. With no value the column receives NULL, which
						' stays distinct from a stored price of 0.
						scCommand.Parameters.Add("@fldProductPrice", SqlDbType.Money).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductPrice", SqlDbType.Money).Value = decfldProductPrice
					End If
					scCommand.Parameters.Add("@fldProductUseExpiry", SqlDbType.Bit).Value = blnfldProductUseExpiry
					If (Not decfldProductTareWeight.HasValue) Then
						' Tare weight is stored independently of the fixed, minimum and maximum
						' weights. No net or gross weight is derived here, so a tare of 0.2 with a
						' fixed weight of 1 stores exactly 0.2 and 1.
						scCommand.Parameters.Add("@fldProductTareWeight", SqlDbType.Money).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductTareWeight", SqlDbType.Money).Value = decfldProductTareWeight
					End If
					If (Not intfldProductTypeID.HasValue) Then
						' The type ID is Nullable(Of Int32) bound as Int, while the location and
						' category IDs further down are Int64 bound as BigInt. Keep each argument
						' type matched to its SqlDbType when editing, so that any value that fits
						' the argument also fits the parameter.
						scCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = intfldProductTypeID
					End If
					If (Not blnfldProductTax.HasValue) Then
						' Tax is a three-state flag. True stores 1, False stores 0, and a Nullable
						' without a value stores NULL. Readers of the column must treat NULL as a
						' third case rather than as False. The same holds for weight base,
						' counter, non-inventory and the other nullable Bit parameters.
						scCommand.Parameters.Add("@fldProductTax", SqlDbType.Bit).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductTax", SqlDbType.Bit).Value = blnfldProductTax
					End If
					If (Not blnfldProductWeightBase.HasValue) Then
						scCommand.Parameters.Add("@fldProductWeightBase", SqlDbType.Bit).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductWeightBase", SqlDbType.Bit).Value = blnfldProductWeightBase
					End If
					If (Not shtfldSpecieCode.HasValue) Then
						' Species code shares the SmallInt mapping used for the MSA grade, so the
						' same Int16 range applies. An unset code stores NULL rather than 0.
						scCommand.Parameters.Add("@fldSpecieCode", SqlDbType.SmallInt).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldSpecieCode", SqlDbType.SmallInt).Value = shtfldSpecieCode
					End If
					If (strfldProductPackage Is Nothing) Then
						' Package, grade and accounting code follow the Is Nothing test. An empty
						' accounting code is therefore stored as "", which matches a search for an
						' empty string but not an IS NULL test.
						scCommand.Parameters.Add("@fldProductPackage", SqlDbType.VarChar).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductPackage", SqlDbType.VarChar).Value = strfldProductPackage
					End If
					If (strfldProductGrade Is Nothing) Then
						' This product grade is free text, separate from the SmallInt MSA grade
						' and the MSA grade IDs above. Nothing here keeps the text and the numeric
						' grades consistent with each other.
						scCommand.Parameters.Add("@fldProductGrade", SqlDbType.VarChar).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductGrade", SqlDbType.VarChar).Value = strfldProductGrade
					End If
					If (strfldProductAccountingCode Is Nothing) Then
						scCommand.Parameters.Add("@fldProductAccountingCode", SqlDbType.VarChar).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductAccountingCode", SqlDbType.VarChar).Value = strfldProductAccountingCode
					End If
					If (Not decfldProductMinLevel.HasValue) Then
						' The level values and their second variants are each written as separate
						' Money parameters. Nothing here relates MinLevel to MaxLevel or MinLevel2
						' to MaxLevel2, so a minimum above its maximum is stored as given.
						scCommand.Parameters.Add("@fldProductMinLevel", SqlDbType.Money).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductMinLevel", SqlDbType.Money).Value = decfldProductMinLevel
					End If
					If (Not decfldProductValue.HasValue) Then
						scCommand.Parameters.Add("@fldProductValue", SqlDbType.Money).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductValue", SqlDbType.Money).Value = decfldProductValue
					End If
					If (Not decfldProductLevel.HasValue) Then
						scCommand.Parameters.Add("@fldProductLevel", SqlDbType.Money).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductLevel", SqlDbType.Money).Value = decfldProductLevel
					End If
					If (Not intfldProductPieces.HasValue) Then
						' Pieces is a whole-number Int parameter. A fractional count cannot reach
						' it because the argument is Nullable(Of Int32), whereas packets and
						' packed further down are Decimal and accept fractions.
						scCommand.Parameters.Add("@fldProductPieces", SqlDbType.Int).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductPieces", SqlDbType.Int).Value = intfldProductPieces
					End If
					If (Not decfldProductMinLevel2.HasValue) Then
						scCommand.Parameters.Add("@fldProductMinLevel2", SqlDbType.Money).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductMinLevel2", SqlDbType.Money).Value = decfldProductMinLevel2
					End If
					If (Not decfldProductMaxLevel.HasValue) Then
						scCommand.Parameters.Add("@fldProductMaxLevel", SqlDbType.Money).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductMaxLevel", SqlDbType.Money).Value = decfldProductMaxLevel
					End If
					If (strfldProductLevelDays Is Nothing) Then
						' Level days and its second variant are free text. This method stores
						' whatever string it receives and neither parses nor validates it.
						scCommand.Parameters.Add("@fldProductLevelDays", SqlDbType.VarChar).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductLevelDays", SqlDbType.VarChar).Value = strfldProductLevelDays
					End If
					If (strfldProductLevelDays2 Is Nothing) Then
						scCommand.Parameters.Add("@fldProductLevelDays2", SqlDbType.VarChar).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductLevelDays2", SqlDbType.VarChar).Value = strfldProductLevelDays2
					End If
					' SqlDbType.DateTime has a lower limit far above DateTime.MinValue and keeps
					' time only to about three milliseconds. An uninitialised DateTime therefore
					' makes the insert fail. An unset print or warning date must arrive without a
					' value rather than as a default date.
					If (Not dtfldProductLastPrint.HasValue) Then
						' A SqlDbType.DateTime parameter does not carry DateTime.Kind. A UTC value
						' and a local value with the same clock reading are therefore stored
						' identically, and callers must agree on one convention for the last print
						' and last warning times.
						scCommand.Parameters.Add("@fldProductLastPrint", SqlDbType.DateTime).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductLastPrint", SqlDbType.DateTime).Value = dtfldProductLastPrint
					End If
					If (Not blnfldProductTriger.HasValue) Then
						' The Triger flag takes the same three-state Bit path as tax, so it stores
						' 1, 0 or NULL depending on the argument.
						scCommand.Parameters.Add("@fldProductTriger", SqlDbType.Bit).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductTriger", SqlDbType.Bit).Value = blnfldProductTriger
					End If
					If (Not dtfldProductLastWarning.HasValue) Then
						' The last warning date takes the same DateTime path as the last print
						' date. A time ending in .001 seconds is stored as .000 because of the
						' type's three-millisecond steps. An exact equality comparison with the
						' value sent can therefore fail.
						scCommand.Parameters.Add("@fldProductLastWarning", SqlDbType.DateTime).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductLastWarning", SqlDbType.DateTime).Value = dtfldProductLastWarning
					End If
					If (Not decfldProductMaxLevel2.HasValue) Then
						scCommand.Parameters.Add("@fldProductMaxLevel2", SqlDbType.Money).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductMaxLevel2", SqlDbType.Money).Value = decfldProductMaxLevel2
					End If
					If (Not decfldProductLevelWeight.HasValue) Then
						scCommand.Parameters.Add("@fldProductLevelWeight", SqlDbType.Money).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductLevelWeight", SqlDbType.Money).Value = decfldProductLevelWeight
					End If
					If (Not blnfldProductCounter.HasValue) Then
						scCommand.Parameters.Add("@fldProductCounter", SqlDbType.Bit).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductCounter", SqlDbType.Bit).Value = blnfldProductCounter
					End If
					If (Not intfldProductShelfSize.HasValue) Then
						' Shelf size and picked count are plain Int parameters. A negative size,
						' or a picked count above the shelf size, is not rejected here.
						scCommand.Parameters.Add("@fldProductShelfSize", SqlDbType.Int).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductShelfSize", SqlDbType.Int).Value = intfldProductShelfSize
					End If
					If (Not intfldProductPicked.HasValue) Then
						scCommand.Parameters.Add("@fldProductPicked", SqlDbType.Int).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductPicked", SqlDbType.Int).Value = intfldProductPicked
					End If
					If (Not lngfldProductLocationID.HasValue) Then
						' The location ID is the first nullable Int64 in the method. With a value
						' it is bound as BigInt unchanged. Without one it sends NULL, which the
						' column must accept for the insert to succeed. The category ID further
						' down follows the same path.
						scCommand.Parameters.Add("@fldProductLocationID", SqlDbType.BigInt).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductLocationID", SqlDbType.BigInt).Value = lngfldProductLocationID
					End If
					If (strfldProductCustCode Is Nothing) Then
						scCommand.Parameters.Add("@fldProductCustCode", SqlDbType.VarChar).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductCustCode", SqlDbType.VarChar).Value = strfldProductCustCode
					End If
					If (Not blnfldProductNonInventory.HasValue) Then
						scCommand.Parameters.Add("@fldProductNonInventory", SqlDbType.Bit).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductNonInventory", SqlDbType.Bit).Value = blnfldProductNonInventory
					End If
					If (Not decfldProductPackets.HasValue) Then
						' Packets and packed are Decimal counts sent as Money. A count of 3 is
						' stored as 3.0000, and a fractional count such as 2.5 is kept. Packed
						' weight beside them is a separate value and is not computed from them.
						scCommand.Parameters.Add("@fldProductPackets", SqlDbType.Money).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductPackets", SqlDbType.Money).Value = decfldProductPackets
					End If
					If (Not decfldProductPacked.HasValue) Then
						scCommand.Parameters.Add("@fldProductPacked", SqlDbType.Money).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductPacked", SqlDbType.Money).Value = decfldProductPacked
					End If
					If (Not decfldProductPackedWeight.HasValue) Then
						scCommand.Parameters.Add("@fldProductPackedWeight", SqlDbType.Money).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductPackedWeight", SqlDbType.Money).Value = decfldProductPackedWeight
					End If
					If (strfldProductNutritionAllergens Is Nothing) Then
						' Allergens and ingredients are free text sent as VarChar and stored as
						' given. No list splitting or trimming happens here.
						scCommand.Parameters.Add("@fldProductNutritionAllergens", SqlDbType.VarChar).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductNutritionAllergens", SqlDbType.VarChar).Value = strfldProductNutritionAllergens
					End If
					If (strfldProductNutritionIngredients Is Nothing) Then
						scCommand.Parameters.Add("@fldProductNutritionIngredients", SqlDbType.VarChar).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductNutritionIngredients", SqlDbType.VarChar).Value = strfldProductNutritionIngredients
					End If
					If (Not decfldProductNutritionPotassium.HasValue) Then
						' Each nutrition figure from potassium to serves is an independent Money
						' value. Fat and fat total, or sugars and carbohydrate total, are not
						' checked against each other, so a sugars value above the carbohydrate
						' total is stored as given.
						scCommand.Parameters.Add("@fldProductNutritionPotassium", SqlDbType.Money).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductNutritionPotassium", SqlDbType.Money).Value = decfldProductNutritionPotassium
					End If
					If (Not decfldProductNutritionSodium.HasValue) Then
						scCommand.Parameters.Add("@fldProductNutritionSodium", SqlDbType.Money).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductNutritionSodium", SqlDbType.Money).Value = decfldProductNutritionSodium
					End If
					If (Not decfldProductNutritionSugars.HasValue) Then
						scCommand.Parameters.Add("@fldProductNutritionSugars", SqlDbType.Money).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductNutritionSugars", SqlDbType.Money).Value = decfldProductNutritionSugars
					End If
					If (Not decfldProductNutritionCarbTotal.HasValue) Then
						scCommand.Parameters.Add("@fldProductNutritionCarbTotal", SqlDbType.Money).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductNutritionCarbTotal", SqlDbType.Money).Value = decfldProductNutritionCarbTotal
					End If
					If (Not decfldProductNutritionFat.HasValue) Then
						scCommand.Parameters.Add("@fldProductNutritionFat", SqlDbType.Money).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductNutritionFat", SqlDbType.Money).Value = decfldProductNutritionFat
					End If
					If (Not decfldProductNutritionFatTotal.HasValue) Then
						scCommand.Parameters.Add("@fldProductNutritionFatTotal", SqlDbType.Money).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductNutritionFatTotal", SqlDbType.Money).Value = decfldProductNutritionFatTotal
					End If
					If (Not decfldProductNutritionProtein.HasValue) Then
						scCommand.Parameters.Add("@fldProductNutritionProtein", SqlDbType.Money).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductNutritionProtein", SqlDbType.Money).Value = decfldProductNutritionProtein
					End If
					If (Not decfldProductNutritionEnergy.HasValue) Then
						scCommand.Parameters.Add("@fldProductNutritionEnergy", SqlDbType.Money).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductNutritionEnergy", SqlDbType.Money).Value = decfldProductNutritionEnergy
					End If
					If (Not decfldProductNutritionSize.HasValue) Then
						scCommand.Parameters.Add("@fldProductNutritionSize", SqlDbType.Money).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductNutritionSize", SqlDbType.Money).Value = decfldProductNutritionSize
					End If
					If (Not decfldProductNutritionServes.HasValue) Then
						scCommand.Parameters.Add("@fldProductNutritionServes", SqlDbType.Money).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductNutritionServes", SqlDbType.Money).Value = decfldProductNutritionServes
					End If
					If (Not lngfldProductCategoryID.HasValue) Then
						scCommand.Parameters.Add("@fldProductCategoryID", SqlDbType.BigInt).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductCategoryID", SqlDbType.BigInt).Value = lngfldProductCategoryID
					End If
					If (strfldProductCustom1 Is Nothing) Then
						' The custom fields, Custom1 to Custom3, CustomText1 and CustomText2, and
						' Custom4 and Custom5 later on, are opaque strings to this method. Each is
						' tested on its own, so any subset may be NULL while the others hold text.
						scCommand.Parameters.Add("@fldProductCustom1", SqlDbType.VarChar).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductCustom1", SqlDbType.VarChar).Value = strfldProductCustom1
					End If
					If (strfldProductCustom2 Is Nothing) Then
						scCommand.Parameters.Add("@fldProductCustom2", SqlDbType.VarChar).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductCustom2", SqlDbType.VarChar).Value = strfldProductCustom2
					End If
					If (strfldProductCustom3 Is Nothing) Then
						scCommand.Parameters.Add("@fldProductCustom3", SqlDbType.VarChar).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductCustom3", SqlDbType.VarChar).Value = strfldProductCustom3
					End If
					If (strfldProductCustomText1 Is Nothing) Then
						scCommand.Parameters.Add("@fldProductCustomText1", SqlDbType.VarChar).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductCustomText1", SqlDbType.VarChar).Value = strfldProductCustomText1
					End If
					If (strfldProductCustomText2 Is Nothing) Then
						scCommand.Parameters.Add("@fldProductCustomText2", SqlDbType.VarChar).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductCustomText2", SqlDbType.VarChar).Value = strfldProductCustomText2
					End If
					If (strfldProductRetailReadyPackage Is Nothing) Then
						scCommand.Parameters.Add("@fldProductRetailReadyPackage", SqlDbType.VarChar).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductRetailReadyPackage", SqlDbType.VarChar).Value = strfldProductRetailReadyPackage
					End If
					' Cost and the ten retail price tiers are independent, and any of them may be
					' NULL. Tiers 7 to 10 sit later in the column list but still bind by name.
					If (Not decfldPriceRetailCost.HasValue) Then
						' Cost is not compared with any retail price tier. A cost of 10 with price
						' 1 set to 8 is stored as given. An unset cost stores NULL rather than 0.
						scCommand.Parameters.Add("@fldPriceRetailCost", SqlDbType.Money).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldPriceRetailCost", SqlDbType.Money).Value = decfldPriceRetailCost
					End If
					If (Not decfldPriceRetailPrice1.HasValue) Then
						scCommand.Parameters.Add("@fldPriceRetailPrice1", SqlDbType.Money).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldPriceRetailPrice1", SqlDbType.Money).Value = decfldPriceRetailPrice1
					End If
					If (Not decfldPriceRetailPrice2.HasValue) Then
						scCommand.Parameters.Add("@fldPriceRetailPrice2", SqlDbType.Money).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldPriceRetailPrice2", SqlDbType.Money).Value = decfldPriceRetailPrice2
					End If
					If (Not decfldPriceRetailPrice3.HasValue) Then
						scCommand.Parameters.Add("@fldPriceRetailPrice3", SqlDbType.Money).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldPriceRetailPrice3", SqlDbType.Money).Value = decfldPriceRetailPrice3
					End If
					If (Not decfldPriceRetailPrice4.HasValue) Then
						scCommand.Parameters.Add("@fldPriceRetailPrice4", SqlDbType.Money).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldPriceRetailPrice4", SqlDbType.Money).Value = decfldPriceRetailPrice4
					End If
					If (Not decfldPriceRetailPrice5.HasValue) Then
						scCommand.Parameters.Add("@fldPriceRetailPrice5", SqlDbType.Money).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldPriceRetailPrice5", SqlDbType.Money).Value = decfldPriceRetailPrice5
					End If
					If (Not decfldPriceRetailPrice6.HasValue) Then
						scCommand.Parameters.Add("@fldPriceRetailPrice6", SqlDbType.Money).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldPriceRetailPrice6", SqlDbType.Money).Value = decfldPriceRetailPrice6
					End If
					If (strfldProductRetailReadyDescription Is Nothing) Then
						' The retail-ready description is a separate VarChar from the main
						' description. It may be NULL even though the main description never is
						' from this method, and the two are never compared or copied into each
						' other here.
						scCommand.Parameters.Add("@fldProductRetailReadyDescription", SqlDbType.VarChar).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductRetailReadyDescription", SqlDbType.VarChar).Value = strfldProductRetailReadyDescription
					End If
					If (Not intfldProductPickedTarget.HasValue) Then
						' Picked target is a whole-number Int, while picked target weight is
						' Money. A caller may set either, both or neither, and no total weight is
						' derived from the count here.
						scCommand.Parameters.Add("@fldProductPickedTarget", SqlDbType.Int).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductPickedTarget", SqlDbType.Int).Value = intfldProductPickedTarget
					End If
					If (Not decfldProductPickedTargetWeight.HasValue) Then
						scCommand.Parameters.Add("@fldProductPickedTargetWeight", SqlDbType.Money).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductPickedTargetWeight", SqlDbType.Money).Value = decfldProductPickedTargetWeight
					End If
					If (Not decfldProductRetailReadyFixWeight.HasValue) Then
						scCommand.Parameters.Add("@fldProductRetailReadyFixWeight", SqlDbType.Money).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductRetailReadyFixWeight", SqlDbType.Money).Value = decfldProductRetailReadyFixWeight
					End If
					If (Not blnfldProductPiecesDependent.HasValue) Then
						' Pieces dependent is a nullable flag and is not tied here to EnterPieces,
						' which always stores 1 or 0. A product can therefore store EnterPieces 0
						' with PiecesDependent 1.
						scCommand.Parameters.Add("@fldProductPiecesDependent", SqlDbType.Bit).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductPiecesDependent", SqlDbType.Bit).Value = blnfldProductPiecesDependent
					End If
					If (Not decfldPriceRetailPrice7.HasValue) Then
						scCommand.Parameters.Add("@fldPriceRetailPrice7", SqlDbType.Money).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldPriceRetailPrice7", SqlDbType.Money).Value = decfldPriceRetailPrice7
					End If
					If (Not decfldPriceRetailPrice8.HasValue) Then
						scCommand.Parameters.Add("@fldPriceRetailPrice8", SqlDbType.Money).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldPriceRetailPrice8", SqlDbType.Money).Value = decfldPriceRetailPrice8
					End If
					If (Not decfldPriceRetailPrice9.HasValue) Then
						scCommand.Parameters.Add("@fldPriceRetailPrice9", SqlDbType.Money).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldPriceRetailPrice9", SqlDbType.Money).Value = decfldPriceRetailPrice9
					End If
					If (Not decfldPriceRetailPrice10.HasValue) Then
						scCommand.Parameters.Add("@fldPriceRetailPrice10", SqlDbType.Money).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldPriceRetailPrice10", SqlDbType.Money).Value = decfldPriceRetailPrice10
					End If
					If (Not blnfldProductHideReplenishment.HasValue) Then
						scCommand.Parameters.Add("@fldProductHideReplenishment", SqlDbType.Bit).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductHideReplenishment", SqlDbType.Bit).Value = blnfldProductHideReplenishment
					End If
					If (Not intfldProductWarningDays.HasValue) Then
						' Warning days is an Int count. Zero and negative values pass through
						' unchanged, and an unset value stores NULL, which is distinct from 0
						' days.
						scCommand.Parameters.Add("@fldProductWarningDays", SqlDbType.Int).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductWarningDays", SqlDbType.Int).Value = intfldProductWarningDays
					End If
					' The argument list of this Sub follows the column list in the same order,
					' ending with these grade IDs and the unprefixed fields. Callers passing
					' arguments by position rely on that order, so adding a column anywhere but
					' the end shifts every later argument. With so many arguments of the same
					' type, such a shift can still compile and write values into the wrong
					' columns.
					scCommand.Parameters.Add("@fldMSAShabuShabuGradeID", SqlDbType.BigInt).Value = lngfldMSAShabuShabuGradeID
					scCommand.Parameters.Add("@fldMSAYakinikuGradeID", SqlDbType.BigInt).Value = lngfldMSAYakinikuGradeID
					If (Not blnfldProductFrozen.HasValue) Then
						' Frozen and export are separate nullable flags. Both may be 1 at once,
						' and nothing here makes them exclusive.
						scCommand.Parameters.Add("@fldProductFrozen", SqlDbType.Bit).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductFrozen", SqlDbType.Bit).Value = blnfldProductFrozen
					End If
					If (Not blnfldProductExport.HasValue) Then
						scCommand.Parameters.Add("@fldProductExport", SqlDbType.Bit).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductExport", SqlDbType.Bit).Value = blnfldProductExport
					End If
					If (strfldProductCustom4 Is Nothing) Then
						scCommand.Parameters.Add("@fldProductCustom4", SqlDbType.VarChar).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductCustom4", SqlDbType.VarChar).Value = strfldProductCustom4
					End If
					If (strfldProductCustom5 Is Nothing) Then
						scCommand.Parameters.Add("@fldProductCustom5", SqlDbType.VarChar).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldProductCustom5", SqlDbType.VarChar).Value = strfldProductCustom5
					End If

					' The remaining columns and parameters have no fld prefix. Keep that spelling
					' in the column list, the VALUES list and these names when editing, because a
					' mismatch between them fails the insert.
					If (Not blnProductIsSynch.HasValue) Then
						' ProductIsSynch is written like any other nullable flag. This method
						' never sets it itself, so a new row carries whatever the caller passes,
						' NULL included.
						scCommand.Parameters.Add("@ProductIsSynch", SqlDbType.Bit).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@ProductIsSynch", SqlDbType.Bit).Value = blnProductIsSynch
					End If
					' The label is the only NVarChar parameter, so it keeps any Unicode
					' characters. The VarChar strings are converted to the database code page, and
					' characters the code page lacks do not survive.
					If (strProductLabel Is Nothing) Then
						scCommand.Parameters.Add("@ProductLabel", SqlDbType.NVarChar).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@ProductLabel", SqlDbType.NVarChar).Value = strProductLabel
					End If
					' SqlDbType.Decimal with no Precision or Scale set takes both from each value.
					' The column's own definition then decides what is kept. This differs from the
					' Money parameters above, which are fixed at four decimal places.
					If (Not decProductPrice2.HasValue) Then
						' For example, a Price2 of 12.345 is sent with precision 5 and scale 3, so
						' the parameter's declared type changes from call to call with the value.
						' Price2 and the minimum price below are not compared with each other or
						' with the Money price.
						scCommand.Parameters.Add("@ProductPrice2", SqlDbType.Decimal).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@ProductPrice2", SqlDbType.Decimal).Value = decProductPrice2
					End If
					' No Size is set on the Char parameters, so SqlClient sizes each one from the
					' length of its value. The same holds for every VarChar and NVarChar parameter
					' in this method.
					If (strProductPosForeColor Is Nothing) Then
						' With the size taken from the value, "Red" is sent as three characters.
						' If the column is a wider fixed-length char, the stored value is padded
						' with trailing spaces, so a reader may get the colour text back with
						' spaces appended.
						scCommand.Parameters.Add("@ProductPosForeColor", SqlDbType.Char).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@ProductPosForeColor", SqlDbType.Char).Value = strProductPosForeColor
					End If
					If (strProductPosBackColor Is Nothing) Then
						scCommand.Parameters.Add("@ProductPosBackColor", SqlDbType.Char).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@ProductPosBackColor", SqlDbType.Char).Value = strProductPosBackColor
					End If
					If (Not intProductPosSortOrder.HasValue) Then
						' Sort order is a nullable Int. Duplicate sort orders across products are
						' not detected here, and NULL stays distinct from 0.
						scCommand.Parameters.Add("@ProductPosSortOrder", SqlDbType.Int).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@ProductPosSortOrder", SqlDbType.Int).Value = intProductPosSortOrder
					End If
					If (Not decProductMinPrice.HasValue) Then
						' The minimum price is not compared with Price2, the Money price or any
						' retail tier. A minimum above the price is stored as given unless the
						' table rejects it.
						scCommand.Parameters.Add("@ProductMinPrice", SqlDbType.Decimal).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@ProductMinPrice", SqlDbType.Decimal).Value = decProductMinPrice
					End If


					' The command never has its Transaction property set. If the caller has begun
					' a SqlTransaction on this connection, SqlClient refuses to run the command,
					' so no local transaction may be pending on the connection when this is
					' called. Exactly one row is inserted or none, and the affected-row count is
					' discarded.
					scCommand.ExecuteNonQuery()
				End Using
			Catch ex As Threading.ThreadAbortException
				' Aborts are recorded and rethrown unchanged instead of being wrapped. This clause
				' must stay above the general catch because VB uses the first matching clause. The
				' runtime re-raises a ThreadAbortException at the end of any catch anyway, so
				' wrapping it would not stop the abort.
				objTrace.Exception(ex)
				' A bare Throw rethrows the caught exception with its original stack trace. Throw
				' ex would instead restart the trace from this catch.
				Throw
			Catch ex As Exception
				' The trace object records the original exception before the wrapper is built. The
				' trace therefore sees the SqlException or other source type and its message,
				' while the caller sees only the ApplicationException. If objTrace.Exception
				' itself throws, that exception escapes in place of the wrapper.
				objTrace.Exception(ex)
				' Every other failure reaches the caller as an ApplicationException, with the
				' method and table name added to the front of the message. This includes
				' SqlException from constraints, overflow or timeout. The original exception stays
				' in InnerException, so callers that need the SQL error number must look there.
				Throw New ApplicationException("clsDbProduct.Insert: Error inserting record to table ""Product"": " & ex.Message, ex)
			End Try
		End Using

	End Sub

#End Region

#End Region

End Class
