Imports System.Data.SqlClient
Imports GalneVan.modGlobals

Partial Public NotInheritable Class clsDbPRODUCT

#Region " Methods "

    ''' <summary>
    ''' Updates the record in table "PRODUCT" according to the given parameter values. Uses the primary key to find the record.
    ''' </summary>
    ''' <param name="strfldProductCode">Value of parameter "@fldProductCode". Primary key. Relevant table field is "fldProductCode".</param>
    ''' <param name="lngfldProductEANBarcode">Value of parameter "@fldProductEANBarcode". Relevant table field is "fldProductEANBarcode".</param>
    ''' <param name="strfldProductGeneralStatement">Value of parameter "@fldProductGeneralStatement". Relevant table field is "fldProductGeneralStatement".</param>
    ''' <param name="strfldProductDescription">Value of parameter "@fldProductDescription". Relevant table field is "fldProductDescription".</param>
    ''' <param name="decfldProductFixWeight">Value of parameter "@fldProductFixWeight". Relevant table field is "fldProductFixWeight".</param>
    ''' <param name="decfldProductMinWeight">Value of parameter "@fldProductMinWeight". Relevant table field is "fldProductMinWeight".</param>
    ''' <param name="decfldProductMaxWeight">Value of parameter "@fldProductMaxWeight". Relevant table field is "fldProductMaxWeight".</param>
    ''' <param name="shtfldProductMSAGrade">Value of parameter "@fldProductMSAGrade". Relevant table field is "fldProductMSAGrade".</param>
    ''' <param name="strfldProductHungStyle">Value of parameter "@fldProductHungStyle". Relevant table field is "fldProductHungStyle".</param>
    ''' <param name="lngfldMSAGrillGradeID">Value of parameter "@fldMSAGrillGradeID". Relevant table field is "fldMSAGrillGradeID".</param>
    ''' <param name="lngfldMSACornGradeID">Value of parameter "@fldMSACornGradeID". Relevant table field is "fldMSACornGradeID".</param>
    ''' <param name="lngfldMSARoastGradeID">Value of parameter "@fldMSARoastGradeID". Relevant table field is "fldMSARoastGradeID".</param>
    ''' <param name="lngfldMSAStirFryGradeID">Value of parameter "@fldMSAStirFryGradeID". Relevant table field is "fldMSAStirFryGradeID".</param>
    ''' <param name="lngfldMSASlowCookGradeID">Value of parameter "@fldMSASlowCookGradeID". Relevant table field is "fldMSASlowCookGradeID".</param>
    ''' <param name="lngfldMSAThinSliceGradeID">Value of parameter "@fldMSAThinSliceGradeID". Relevant table field is "fldMSAThinSliceGradeID".</param>
    ''' <param name="blnfldProductActive">Value of parameter "@fldProductActive". Relevant table field is "fldProductActive".</param>
    ''' <param name="blnfldProductEnterPieces">Value of parameter "@fldProductEnterPieces". Relevant table field is "fldProductEnterPieces".</param>
    ''' <param name="decfldProductPrice">Value of parameter "@fldProductPrice". Relevant table field is "fldProductPrice".</param>
    ''' <param name="blnfldProductUseExpiry">Value of parameter "@fldProductUseExpiry". Relevant table field is "fldProductUseExpiry".</param>
    ''' <param name="decfldProductTareWeight">Value of parameter "@fldProductTareWeight". Relevant table field is "fldProductTareWeight".</param>
    ''' <param name="intfldProductTypeID">Value of parameter "@fldProductTypeID". Relevant table field is "fldProductTypeID".</param>
    ''' <param name="blnfldProductTax">Value of parameter "@fldProductTax". Relevant table field is "fldProductTax".</param>
    ''' <param name="blnfldProductWeightBase">Value of parameter "@fldProductWeightBase". Relevant table field is "fldProductWeightBase".</param>
    ''' <param name="shtfldSpecieCode">Value of parameter "@fldSpecieCode". Relevant table field is "fldSpecieCode".</param>
    ''' <param name="strfldProductPackage">Value of parameter "@fldProductPackage". Relevant table field is "fldProductPackage".</param>
    ''' <param name="strfldProductGrade">Value of parameter "@fldProductGrade". Relevant table field is "fldProductGrade".</param>
    ''' <param name="strfldProductAccountingCode">Value of parameter "@fldProductAccountingCode". Relevant table field is "fldProductAccountingCode".</param>
    ''' <param name="decfldProductMinLevel">Value of parameter "@fldProductMinLevel". Relevant table field is "fldProductMinLevel".</param>
    ''' <param name="decfldProductValue">Value of parameter "@fldProductValue". Relevant table field is "fldProductValue".</param>
    ''' <param name="decfldProductLevel">Value of parameter "@fldProductLevel". Relevant table field is "fldProductLevel".</param>
    ''' <param name="intfldProductPieces">Value of parameter "@fldProductPieces". Relevant table field is "fldProductPieces".</param>
    ''' <param name="decfldProductLevelWeight">Value of parameter "@fldProductLevelWeight". Relevant table field is "fldProductLevelWeight".</param>
    ''' <param name="decfldProductMaxLevel2">Value of parameter "@fldProductMaxLevel2". Relevant table field is "fldProductMaxLevel2".</param>
    ''' <param name="dtfldProductLastWarning">Value of parameter "@fldProductLastWarning". Relevant table field is "fldProductLastWarning".</param>
    ''' <param name="blnfldProductTriger">Value of parameter "@fldProductTriger". Relevant table field is "fldProductTriger".</param>
    ''' <param name="blnfldProductNonInventory">Value of parameter "@fldProductNonInventory". Relevant table field is "fldProductNonInventory".</param>
    ''' <param name="dtfldProductLastPrint">Value of parameter "@fldProductLastPrint". Relevant table field is "fldProductLastPrint".</param>
    ''' <param name="strfldProductLevelDays2">Value of parameter "@fldProductLevelDays2". Relevant table field is "fldProductLevelDays2".</param>
    ''' <param name="strfldProductLevelDays">Value of parameter "@fldProductLevelDays". Relevant table field is "fldProductLevelDays".</param>
    ''' <param name="decfldProductMaxLevel">Value of parameter "@fldProductMaxLevel". Relevant table field is "fldProductMaxLevel".</param>
    ''' <param name="decfldProductMinLevel2">Value of parameter "@fldProductMinLevel2". Relevant table field is "fldProductMinLevel2".</param>
    ''' <param name="blnfldProductCounter">Value of parameter "@fldProductCounter". Relevant table field is "fldProductCounter".</param>
    ''' <param name="intfldProductShelfSize">Value of parameter "@fldProductShelfSize". Relevant table field is "fldProductShelfSize".</param>
    ''' <param name="intfldProductPicked">Value of parameter "@fldProductPicked". Relevant table field is "fldProductPicked".</param>
    ''' <param name="lngfldProductLocationID">Value of parameter "@fldProductLocationID". Relevant table field is "fldProductLocationID".</param>
    ''' <param name="strfldProductCustCode">Value of parameter "@fldProductCustCode". Relevant table field is "fldProductCustCode".</param>
    ''' <param name="decfldProductPackets">Value of parameter "@fldProductPackets". Relevant table field is "fldProductPackets".</param>
    ''' <param name="decfldProductPacked">Value of parameter "@fldProductPacked". Relevant table field is "fldProductPacked".</param>
    ''' <param name="strfldProductNutritionAllergens">Value of parameter "@fldProductNutritionAllergens". Relevant table field is "fldProductNutritionAllergens".</param>
    ''' <param name="strfldProductNutritionIngredients">Value of parameter "@fldProductNutritionIngredients". Relevant table field is "fldProductNutritionIngredients".</param>
    ''' <param name="decfldProductNutritionPotassium">Value of parameter "@fldProductNutritionPotassium". Relevant table field is "fldProductNutritionPotassium".</param>
    ''' <param name="decfldProductNutritionSodium">Value of parameter "@fldProductNutritionSodium". Relevant table field is "fldProductNutritionSodium".</param>
    ''' <param name="decfldProductNutritionSugars">Value of parameter "@fldProductNutritionSugars". Relevant table field is "fldProductNutritionSugars".</param>
    ''' <param name="decfldProductNutritionCarbTotal">Value of parameter "@fldProductNutritionCarbTotal". Relevant table field is "fldProductNutritionCarbTotal".</param>
    ''' <param name="decfldProductNutritionFat">Value of parameter "@fldProductNutritionFat". Relevant table field is "fldProductNutritionFat".</param>
    ''' <param name="decfldProductNutritionProtein">Value of parameter "@fldProductNutritionProtein". Relevant table field is "fldProductNutritionProtein".</param>
    ''' <param name="decfldProductNutritionEnergy">Value of parameter "@fldProductNutritionEnergy". Relevant table field is "fldProductNutritionEnergy".</param>
    ''' <param name="decfldProductNutritionSize">Value of parameter "@fldProductNutritionSize". Relevant table field is "fldProductNutritionSize".</param>
    ''' <param name="decfldProductNutritionServes">Value of parameter "@fldProductNutritionServes". Relevant table field is "fldProductNutritionServes".</param>
    ''' <param name="lngfldProductCategoryID">Value of parameter "@fldProductCategoryID". Relevant table field is "fldProductCategoryID".</param>
    ''' <param name="decfldProductNutritionFatTotal">Value of parameter "@fldProductNutritionFatTotal". Relevant table field is "fldProductNutritionFatTotal".</param>
    ''' <param name="strfldProductCustom3">Value of parameter "@fldProductCustom3". Relevant table field is "fldProductCustom3".</param>
    ''' <param name="strfldProductCustom2">Value of parameter "@fldProductCustom2". Relevant table field is "fldProductCustom2".</param>
    ''' <param name="strfldProductCustom1">Value of parameter "@fldProductCustom1". Relevant table field is "fldProductCustom1".</param>
    ''' <param name="strfldProductCustomText2">Value of parameter "@fldProductCustomText2". Relevant table field is "fldProductCustomText2".</param>
    ''' <param name="strfldProductCustomText1">Value of parameter "@fldProductCustomText1". Relevant table field is "fldProductCustomText1".</param>
    ''' <param name="decfldProductPackedWeight">Value of parameter "@fldProductPackedWeight". Relevant table field is "fldProductPackedWeight".</param>
    ''' <param name="decfldPriceRetailCost">Value of parameter "@fldPriceRetailCost". Relevant table field is "fldPriceRetailCost".</param>
    ''' <param name="decfldPriceRetailPrice1">Value of parameter "@fldPriceRetailPrice1". Relevant table field is "fldPriceRetailPrice1".</param>
    ''' <param name="decfldPriceRetailPrice2">Value of parameter "@fldPriceRetailPrice2". Relevant table field is "fldPriceRetailPrice2".</param>
    ''' <param name="decfldPriceRetailPrice3">Value of parameter "@fldPriceRetailPrice3". Relevant table field is "fldPriceRetailPrice3".</param>
    ''' <param name="decfldPriceRetailPrice4">Value of parameter "@fldPriceRetailPrice4". Relevant table field is "fldPriceRetailPrice4".</param>
    ''' <param name="decfldPriceRetailPrice5">Value of parameter "@fldPriceRetailPrice5". Relevant table field is "fldPriceRetailPrice5".</param>
    ''' <param name="decfldPriceRetailPrice6">Value of parameter "@fldPriceRetailPrice6". Relevant table field is "fldPriceRetailPrice6".</param>
    ''' <param name="strfldProductRetailReadyDescription">Value of parameter "@fldProductRetailReadyDescription". Relevant table field is "fldProductRetailReadyDescription".</param>
    ''' <param name="strfldProductRetailReadyPackage">Value of parameter "@fldProductRetailReadyPackage". Relevant table field is "fldProductRetailReadyPackage".</param>
    ''' <param name="intfldProductPickedTarget">Value of parameter "@fldProductPickedTarget". Relevant table field is "fldProductPickedTarget".</param>
    ''' <param name="decfldProductPickedTargetWeight">Value of parameter "@fldProductPickedTargetWeight". Relevant table field is "fldProductPickedTargetWeight".</param>
    ''' <param name="decfldProductRetailReadyFixWeight">Value of parameter "@fldProductRetailReadyFixWeight". Relevant table field is "fldProductRetailReadyFixWeight".</param>
    ''' <param name="blnfldProductPiecesDependent">Value of parameter "@fldProductPiecesDependent". Relevant table field is "fldProductPiecesDependent".</param>
    ''' <param name="decfldPriceRetailPrice7">Value of parameter "@fldPriceRetailPrice7". Relevant table field is "fldPriceRetailPrice7".</param>
    ''' <param name="decfldPriceRetailPrice8">Value of parameter "@fldPriceRetailPrice8". Relevant table field is "fldPriceRetailPrice8".</param>
    ''' <param name="decfldPriceRetailPrice9">Value of parameter "@fldPriceRetailPrice9". Relevant table field is "fldPriceRetailPrice9".</param>
    ''' <param name="decfldPriceRetailPrice10">Value of parameter "@fldPriceRetailPrice10". Relevant table field is "fldPriceRetailPrice10".</param>
    ''' <param name="blnfldProductHideReplenishment">Value of parameter "@fldProductHideReplenishment". Relevant table field is "fldProductHideReplenishment".</param>
    ''' <param name="intfldProductWarningDays">Value of parameter "@fldProductWarningDays". Relevant table field is "fldProductWarningDays".</param>
    ''' <param name="blnfldProductFrozen">Value of parameter "@fldProductFrozen". Relevant table field is "fldProductFrozen".</param>
    ''' <param name="blnfldProductExport">Value of parameter "@fldProductExport". Relevant table field is "fldProductExport".</param>
    ''' <param name="lngfldMSAShabuShabuGradeID">Value of parameter "@fldMSAShabuShabuGradeID". Relevant table field is "fldMSAShabuShabuGradeID".</param>
    ''' <param name="lngfldMSAYakinikuGradeID">Value of parameter "@fldMSAYakinikuGradeID". Relevant table field is "fldMSAYakinikuGradeID".</param>
    ''' <param name="blnProductIsSynch">Value of parameter "@ProductIsSynch". Relevant table field is "ProductIsSynch".</param>
    ''' <param name="strProductLabel">Value of parameter "@ProductLabel". Relevant table field is "ProductLabel".</param>
    ''' <param name="decProductMinPrice">Value of parameter "@ProductMinPrice". Relevant table field is "ProductMinPrice".</param>
    ''' <param name="decProductPrice2">Value of parameter "@ProductPrice2". Relevant table field is "ProductPrice2".</param>
    ''' <param name="strfldProductCustom4">Value of parameter "@fldProductCustom4". Relevant table field is "fldProductCustom4".</param>
    ''' <param name="strfldProductCustom5">Value of parameter "@fldProductCustom5". Relevant table field is "fldProductCustom5".</param>
    ''' <param name="strProductPosForeColor">Value of parameter "@ProductPosForeColor". Relevant table field is "ProductPosForeColor".</param>
    ''' <param name="strProductPosBackColor">Value of parameter "@ProductPosBackColor". Relevant table field is "ProductPosBackColor".</param>
    ''' <param name="intProductPosSortOrder">Value of parameter "@ProductPosSortOrder". Relevant table field is "ProductPosSortOrder".</param>
    ''' <remarks>In case of unique key conflicts an exception is thrown.</remarks>
    Friend Shared Sub Update( _
                ByVal strfldProductCode As String, _
                ByVal lngfldProductEANBarcode As Int64, _
                ByVal strfldProductGeneralStatement As String, _
                ByVal strfldProductDescription As String, _
                ByVal decfldProductFixWeight As Nullable(Of Decimal), _
                ByVal decfldProductMinWeight As Nullable(Of Decimal), _
                ByVal decfldProductMaxWeight As Nullable(Of Decimal), _
                ByVal shtfldProductMSAGrade As Nullable(Of Int16), _
                ByVal strfldProductHungStyle As String, _
                ByVal lngfldMSAGrillGradeID As Int64, _
                ByVal lngfldMSACornGradeID As Int64, _
                ByVal lngfldMSARoastGradeID As Int64, _
                ByVal lngfldMSAStirFryGradeID As Int64, _
                ByVal lngfldMSASlowCookGradeID As Int64, _
                ByVal lngfldMSAThinSliceGradeID As Int64, _
                ByVal blnfldProductActive As Nullable(Of Boolean), _
                ByVal blnfldProductEnterPieces As Boolean, _
                ByVal decfldProductPrice As Nullable(Of Decimal), _
                ByVal blnfldProductUseExpiry As Boolean, _
                ByVal decfldProductTareWeight As Nullable(Of Decimal), _
                ByVal intfldProductTypeID As Nullable(Of Int32), _
                ByVal blnfldProductTax As Nullable(Of Boolean), _
                ByVal blnfldProductWeightBase As Nullable(Of Boolean), _
                ByVal shtfldSpecieCode As Nullable(Of Int16), _
                ByVal strfldProductPackage As String, _
                ByVal strfldProductGrade As String, _
                ByVal strfldProductAccountingCode As String, _
                ByVal decfldProductMinLevel As Nullable(Of Decimal), _
                ByVal decfldProductValue As Nullable(Of Decimal), _
                ByVal decfldProductLevel As Nullable(Of Decimal), _
                ByVal intfldProductPieces As Nullable(Of Int32), _
                ByVal decfldProductLevelWeight As Nullable(Of Decimal), _
                ByVal decfldProductMaxLevel2 As Nullable(Of Decimal), _
                ByVal dtfldProductLastWarning As Nullable(Of DateTime), _
                ByVal blnfldProductTriger As Nullable(Of Boolean), _
                ByVal blnfldProductNonInventory As Nullable(Of Boolean), _
                ByVal dtfldProductLastPrint As Nullable(Of DateTime), _
                ByVal strfldProductLevelDays2 As String, _
                ByVal strfldProductLevelDays As String, _
                ByVal decfldProductMaxLevel As Nullable(Of Decimal), _
                ByVal decfldProductMinLevel2 As Nullable(Of Decimal), _
                ByVal blnfldProductCounter As Nullable(Of Boolean), _
                ByVal intfldProductShelfSize As Nullable(Of Int32), _
                ByVal intfldProductPicked As Nullable(Of Int32), _
                ByVal lngfldProductLocationID As Nullable(Of Int64), _
                ByVal strfldProductCustCode As String, _
                ByVal decfldProductPackets As Nullable(Of Decimal), _
                ByVal decfldProductPacked As Nullable(Of Decimal), _
                ByVal strfldProductNutritionAllergens As String, _
                ByVal strfldProductNutritionIngredients As String, _
                ByVal decfldProductNutritionPotassium As Nullable(Of Decimal), _
                ByVal decfldProductNutritionSodium As Nullable(Of Decimal), _
                ByVal decfldProductNutritionSugars As Nullable(Of Decimal), _
                ByVal decfldProductNutritionCarbTotal As Nullable(Of Decimal), _
                ByVal decfldProductNutritionFat As Nullable(Of Decimal), _
                ByVal decfldProductNutritionProtein As Nullable(Of Decimal), _
                ByVal decfldProductNutritionEnergy As Nullable(Of Decimal), _
                ByVal decfldProductNutritionSize As Nullable(Of Decimal), _
                ByVal decfldProductNutritionServes As Nullable(Of Decimal), _
                ByVal lngfldProductCategoryID As Nullable(Of Int64), _
                ByVal decfldProductNutritionFatTotal As Nullable(Of Decimal), _
                ByVal strfldProductCustom3 As String, _
                ByVal strfldProductCustom2 As String, _
                ByVal strfldProductCustom1 As String, _
                ByVal strfldProductCustomText2 As String, _
                ByVal strfldProductCustomText1 As String, _
                ByVal decfldProductPackedWeight As Nullable(Of Decimal), _
                ByVal decfldPriceRetailCost As Nullable(Of Decimal), _
                ByVal decfldPriceRetailPrice1 As Nullable(Of Decimal), _
                ByVal decfldPriceRetailPrice2 As Nullable(Of Decimal), _
                ByVal decfldPriceRetailPrice3 As Nullable(Of Decimal), _
                ByVal decfldPriceRetailPrice4 As Nullable(Of Decimal), _
                ByVal decfldPriceRetailPrice5 As Nullable(Of Decimal), _
                ByVal decfldPriceRetailPrice6 As Nullable(Of Decimal), _
                ByVal strfldProductRetailReadyDescription As String, _
                ByVal strfldProductRetailReadyPackage As String, _
                ByVal intfldProductPickedTarget As Nullable(Of Int32), _
                ByVal decfldProductPickedTargetWeight As Nullable(Of Decimal), _
                ByVal decfldProductRetailReadyFixWeight As Nullable(Of Decimal), _
                ByVal blnfldProductPiecesDependent As Nullable(Of Boolean), _
                ByVal decfldPriceRetailPrice7 As Nullable(Of Decimal), _
                ByVal decfldPriceRetailPrice8 As Nullable(Of Decimal), _
                ByVal decfldPriceRetailPrice9 As Nullable(Of Decimal), _
                ByVal decfldPriceRetailPrice10 As Nullable(Of Decimal), _
                ByVal blnfldProductHideReplenishment As Nullable(Of Boolean), _
                ByVal intfldProductWarningDays As Nullable(Of Int32), _
                ByVal blnfldProductFrozen As Nullable(Of Boolean), _
                ByVal blnfldProductExport As Nullable(Of Boolean), _
                ByVal lngfldMSAShabuShabuGradeID As Int64, _
                ByVal lngfldMSAYakinikuGradeID As Int64, _
                ByVal blnProductIsSynch As Nullable(Of Boolean), _
                ByVal strProductLabel As String, _
                ByVal decProductMinPrice As Nullable(Of Decimal), _
                ByVal decProductPrice2 As Nullable(Of Decimal), _
                ByVal strfldProductCustom4 As String, _
                ByVal strfldProductCustom5 As String, _
                ByVal strProductPosForeColor As String, _
                ByVal strProductPosBackColor As String, _
                ByVal intProductPosSortOrder As Nullable(Of Int32))

        ' The trace object encloses the Try, so it is disposed on every exit, including exceptions
        ' thrown from either Catch.
        Using TraceObject As New modPerformance.TraceObject
            ' Building the SQL, opening the connection and executing all sit inside this one Try,
            ' so any of them can end in the handlers below.
            Try
                ' Create the query string (with pivot parameters)
                Dim strSQL As String = "UPDATE [PRODUCT] SET [fldProductEANBarcode] = @fldProductEANBarcode, [fldProductGeneralStatement] = @fldProductGeneralStatement, [fldProductDescription] = @fldProductDescription, [fldProductFixWeight] = @fldProductFixWeight, [fldProductMinWeight] = @fldProductMinWeight, [fldProductMaxWeight] = @fldProductMaxWeight, [fldProductMSAGrade] = @fldProductMSAGrade, [fldProductHungStyle] = @fldProductHungStyle, [fldMSAGrillGradeID] = @fldMSAGrillGradeID, [fldMSACornGradeID] = @fldMSACornGradeID, [fldMSARoastGradeID] = @fldMSARoastGradeID, [fldMSAStirFryGradeID] = @fldMSAStirFryGradeID, [fldMSASlowCookGradeID] = @fldMSASlowCookGradeID, [fldMSAThinSliceGradeID] = @fldMSAThinSliceGradeID, [fldProductActive] = @fldProductActive, [fldProductEnterPieces] = @fldProductEnterPieces, [fldProductPrice] = @fldProductPrice, [fldProductUseExpiry] = @fldProductUseExpiry, [fldProductTareWeight] = @fldProductTareWeight, [fldProductTypeID] = @fldProductTypeID, [fldProductTax] = @fldProductTax, [fldProductWeightBase] = @fldProductWeightBase, [fldSpecieCode] = @fldSpecieCode, [fldProductPackage] = @fldProductPackage, [fldProductGrade] = @fldProductGrade, [fldProductAccountingCode] = @fldProductAccountingCode, [fldProductMinLevel] = @fldProductMinLevel, [fldProductValue] = @fldProductValue, [fldProductLevel] = @fldProductLevel, [fldProductPieces] = @fldProductPieces, [fldProductLevelWeight] = @fldProductLevelWeight, [fldProductMaxLevel2] = @fldProductMaxLevel2, [fldProductLastWarning] = @fldProductLastWarning, [fldProductTriger] = @fldProductTriger, [fldProductNonInventory] = @fldProductNonInventory, [fldProductLastPrint] = @fldProductLastPrint, [fldProductLevelDays2] = @fldProductLevelDays2, [fldProductLevelDays] = @fldProductLevelDays, [fldProductMaxLevel] = @fldProductMaxLevel, [fldProductMinLevel2] = @fldProductMinLevel2, [fldProductCounter] = @fldProductCounter, [fldProductShelfSize] = @fldProductShelfSize, [fldProductPicked] = @fldProductPicked, [fldProductLocationID] = @fldProductLocationID, [fldProductCustCode] = @fldProductCustCode, [fldProductPackets] = @fldProductPackets, [fldProductPacked] = @fldProductPacked, [fldProductNutritionAllergens] = @fldProductNutritionAllergens, [fldProductNutritionIngredients] = @fldProductNutritionIngredients, [fldProductNutritionPotassium] = @fldProductNutritionPotassium, [fldProductNutritionSodium] = @fldProductNutritionSodium, [fldProductNutritionSugars] = @fldProductNutritionSugars, [fldProductNutritionCarbTotal] = @fldProductNutritionCarbTotal, [fldProductNutritionFat] = @fldProductNutritionFat, [fldProductNutritionProtein] = @fldProductNutritionProtein, [fldProductNutritionEnergy] = @fldProductNutritionEnergy, [fldProductNutritionSize] = @fldProductNutritionSize, [fldProductNutritionServes] = @fldProductNutritionServes, [fldProductCategoryID] = @fldProductCategoryID, [fldProductNutritionFatTotal] = @fldProductNutritionFatTotal, [fldProductCustom3] = @fldProductCustom3, [fldProductCustom2] = @fldProductCustom2, [fldProductCustom1] = @fldProductCustom1, [fldProductCustomText2] = @fldProductCustomText2, [fldProductCustomText1] = @fldProductCustomText1, [fldProductPackedWeight] = @fldProductPackedWeight, [fldPriceRetailCost] = @fldPriceRetailCost, [fldPriceRetailPrice1] = @fldPriceRetailPrice1, [fldPriceRetailPrice2] = @fldPriceRetailPrice2, [fldPriceRetailPrice3] = @fldPriceRetailPrice3, [fldPriceRetailPrice4] = @fldPriceRetailPrice4, [fldPriceRetailPrice5] = @fldPriceRetailPrice5, [fldPriceRetailPrice6] = @fldPriceRetailPrice6, [fldProductRetailReadyDescription] = @fldProductRetailReadyDescription, [fldProductRetailReadyPackage] = @fldProductRetailReadyPackage, [fldProductPickedTarget] = @fldProductPickedTarget, [fldProductPickedTargetWeight] = @fldProductPickedTargetWeight, [fldProductRetailReadyFixWeight] = @fldProductRetailReadyFixWeight, [fldProductPiecesDependent] = @fldProductPiecesDependent, [fldPriceRetailPrice7] = @fldPriceRetailPrice7, [fldPriceRetailPrice8] = @fldPriceRetailPrice8, [fldPriceRetailPrice9] = @fldPriceRetailPrice9, [fldPriceRetailPrice10] = @fldPriceRetailPrice10, [fldProductHideReplenishment] = @fldProductHideReplenishment, [fldProductWarningDays] = @fldProductWarningDays, [fldProductFrozen] = @fldProductFrozen, [fldProductExport] = @fldProductExport, [fldMSAShabuShabuGradeID] = @fldMSAShabuShabuGradeID, [fldMSAYakinikuGradeID] = @fldMSAYakinikuGradeID, [ProductIsSynch] = @ProductIsSynch, [ProductLabel] = @ProductLabel, [ProductMinPrice] = @ProductMinPrice, [ProductPrice2] = @ProductPrice2, [fldProductCustom4] = @fldProductCustom4, [fldProductCustom5] = @fldProductCustom5, [ProductPosForeColor] = @ProductPosForeColor, [ProductPosBackColor] = @ProductPosBackColor, [ProductPosSortOrder] = @ProductPosSortOrder WHERE [fldProductCode] = @fldProductCode"

                ' Create new connection
                Using SQLConnection As New SqlConnection(g_strConnectionString)

                    ' Open connection
                    SQLConnection.Open()

                    ' The affected-row count from ExecuteNonQuery is never read. A product code
                    ' that matches no record therefore writes nothing and raises no error. The
                    ' code is used only in the WHERE clause and never in the SET list, so this
                    ' method cannot change a record's key. The UPDATE is one statement, so SQL
                    ' Server applies either all of the columns or none of them.
                    Using SQLCommand As SqlCommand = New SqlCommand(strSQL, SQLConnection)
                        'Use a short timeout of 5 seconds to reduce table locking that can occure when stock is due to be saved and multiple lookups locking the table
                        SQLCommand.CommandTimeout = 5

                        ' Add parameters and their values to the command (pivot first then remaining)
                        With SQLCommand.Parameters
                        ' SqlClient binds parameters by name, so the order of the Add calls does
                        ' not matter. Each name must still match a placeholder in strSQL exactly.
                        ' A placeholder with no Add fails the whole update, so a new column needs
                        ' both a SET entry and an Add.
                        .Add("@fldProductCode", SqlDbType.VarChar).Value = strfldProductCode
                        ' The barcode always travels as a number, so it is never NULL and has no
                        ' leading zeros. For example, a 13-digit code 0012345678905 is stored as
                        ' 12345678905. Anything that prints or compares the full barcode has to
                        ' pad it back to width.
                        .Add("@fldProductEANBarcode", SqlDbType.BigInt).Value = lngfldProductEANBarcode
                        ' The code, the general statement and the description are the only strings
                        ' here without an Is Nothing test. If one of them is Nothing, its
                        ' parameter has no value. SQL Server then reports the parameter as not
                        ' supplied, and the call ends in an ApplicationException instead of
                        ' storing NULL. Pass an empty string when no text is wanted.
                        .Add("@fldProductGeneralStatement", SqlDbType.VarChar).Value = strfldProductGeneralStatement
                        .Add("@fldProductDescription", SqlDbType.VarChar).Value = strfldProductDescription
                        ' Is Nothing on a Nullable(Of T) is true when the value is missing. Only
                        ' that case writes SQL NULL. Zero, False and empty strings are stored as
                        ' given, not as NULL. Every nullable argument below follows this same pair
                        ' of branches. In the Else branch the boxed value is the plain Decimal,
                        ' not the Nullable wrapper.
                        If decfldProductFixWeight Is Nothing Then
                            .Add("@fldProductFixWeight", SqlDbType.Money).Value = DBNull.Value
                        Else
                            ' Money keeps four decimal places and holds values up to about 922
                            ' trillion either way. A weight such as 1.23456 cannot be stored
                            ' exactly, because only four decimal places survive. A value beyond
                            ' that range fails the whole update. The same limit applies to every
                            ' weight, level, packet count, nutrition amount and retail price sent
                            ' as Money in this method.
                            .Add("@fldProductFixWeight", SqlDbType.Money).Value = decfldProductFixWeight
                        End If
                        If decfldProductMinWeight Is Nothing Then
                            .Add("@fldProductMinWeight", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductMinWeight", SqlDbType.Money).Value = decfldProductMinWeight
                        End If
                        If decfldProductMaxWeight Is Nothing Then
                            .Add("@fldProductMaxWeight", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductMaxWeight", SqlDbType.Money).Value = decfldProductMaxWeight
                        End If
                        ' Int16 already limits the grade to -32768 through 32767, which fits
                        ' SmallInt exactly. No range check is needed here.
                        If shtfldProductMSAGrade Is Nothing Then
                            .Add("@fldProductMSAGrade", SqlDbType.SmallInt).Value = DBNull.Value
                        Else
                            .Add("@fldProductMSAGrade", SqlDbType.SmallInt).Value = shtfldProductMSAGrade
                        End If
                        ' Nothing and an empty string are stored differently: Nothing becomes NULL
                        ' and "" stays "". In SQL, a test of = '' does not match NULL, so the two
                        ' cases read back differently.
                        If strfldProductHungStyle Is Nothing Then
                            .Add("@fldProductHungStyle", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Add("@fldProductHungStyle", SqlDbType.VarChar).Value = strfldProductHungStyle
                        End If
                        ' The cooking-method grade IDs are plain Int64. Every call overwrites them
                        ' with a number, and this method has no way to set them to NULL. A caller
                        ' with no grade to give still writes a value such as 0.
                        .Add("@fldMSAGrillGradeID", SqlDbType.BigInt).Value = lngfldMSAGrillGradeID
                        .Add("@fldMSACornGradeID", SqlDbType.BigInt).Value = lngfldMSACornGradeID
                        .Add("@fldMSARoastGradeID", SqlDbType.BigInt).Value = lngfldMSARoastGradeID
                        .Add("@fldMSAStirFryGradeID", SqlDbType.BigInt).Value = lngfldMSAStirFryGradeID
                        .Add("@fldMSASlowCookGradeID", SqlDbType.BigInt).Value = lngfldMSASlowCookGradeID
                        .Add("@fldMSAThinSliceGradeID", SqlDbType.BigInt).Value = lngfldMSAThinSliceGradeID
                        ' fldProductActive can be stored as NULL, which is neither true nor false
                        ' in SQL. A query that filters on = 1 or on = 0 skips such a record
                        ' entirely.
                        If blnfldProductActive Is Nothing Then
                            .Add("@fldProductActive", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            .Add("@fldProductActive", SqlDbType.Bit).Value = blnfldProductActive
                        End If
                        ' fldProductEnterPieces is a plain Boolean, so it is always written as 0
                        ' or 1 and never as NULL. The same holds for fldProductUseExpiry below.
                        .Add("@fldProductEnterPieces", SqlDbType.Bit).Value = blnfldProductEnterPieces
                        If decfldProductPrice Is Nothing Then
                            .Add("@fldProductPrice", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductPrice", SqlDbType.Money).Value = decfldProductPrice
                        End If
                        .Add("@fldProductUseExpiry", SqlDbType.Bit).Value = blnfldProductUseExpiry
                        If decfldProductTareWeight Is Nothing Then
                            .Add("@fldProductTareWeight", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductTareWeight", SqlDbType.Money).Value = decfldProductTareWeight
                        End If
                        ' Int32 limits the type ID to the Int range, so it cannot overflow the
                        ' parameter.
                        If intfldProductTypeID Is Nothing Then
                            .Add("@fldProductTypeID", SqlDbType.Int).Value = DBNull.Value
                        Else
                            .Add("@fldProductTypeID", SqlDbType.Int).Value = intfldProductTypeID
                        End If
                        If blnfldProductTax Is Nothing Then
                            .Add("@fldProductTax", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            .Add("@fldProductTax", SqlDbType.Bit).Value = blnfldProductTax
                        End If
                        If blnfldProductWeightBase Is Nothing Then
                            .Add("@fldProductWeightBase", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            .Add("@fldProductWeightBase", SqlDbType.Bit).Value = blnfldProductWeightBase
                        End If
                        If shtfldSpecieCode Is Nothing Then
                            .Add("@fldSpecieCode", SqlDbType.SmallInt).Value = DBNull.Value
                        Else
                            .Add("@fldSpecieCode", SqlDbType.SmallInt).Value = shtfldSpecieCode
                        End If
                        If strfldProductPackage Is Nothing Then
                            .Add("@fldProductPackage", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Add("@fldProductPackage", SqlDbType.VarChar).Value = strfldProductPackage
                        End If
                        If strfldProductGrade Is Nothing Then
                            .Add("@fldProductGrade", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Add("@fldProductGrade", SqlDbType.VarChar).Value = strfldProductGrade
                        End If
                        If strfldProductAccountingCode Is Nothing Then
                            .Add("@fldProductAccountingCode", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Add("@fldProductAccountingCode", SqlDbType.VarChar).Value = strfldProductAccountingCode
                        End If
                        If decfldProductMinLevel Is Nothing Then
                            .Add("@fldProductMinLevel", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductMinLevel", SqlDbType.Money).Value = decfldProductMinLevel
                        End If
                        If decfldProductValue Is Nothing Then
                            .Add("@fldProductValue", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductValue", SqlDbType.Money).Value = decfldProductValue
                        End If
                        If decfldProductLevel Is Nothing Then
                            .Add("@fldProductLevel", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductLevel", SqlDbType.Money).Value = decfldProductLevel
                        End If
                        ' Pieces, picked counts and targets are Int32 and fit the Int parameter.
                        ' Nothing writes NULL, while 0 is stored as 0.
                        If intfldProductPieces Is Nothing Then
                            .Add("@fldProductPieces", SqlDbType.Int).Value = DBNull.Value
                        Else
                            .Add("@fldProductPieces", SqlDbType.Int).Value = intfldProductPieces
                        End If
                        If decfldProductLevelWeight Is Nothing Then
                            .Add("@fldProductLevelWeight", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductLevelWeight", SqlDbType.Money).Value = decfldProductLevelWeight
                        End If
                        If decfldProductMaxLevel2 Is Nothing Then
                            .Add("@fldProductMaxLevel2", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductMaxLevel2", SqlDbType.Money).Value = decfldProductMaxLevel2
                        End If
                        ' SqlDbType.DateTime accepts a narrower range than .NET DateTime.
                        ' DateTime.MinValue falls outside it, so passing it fails the call; pass
                        ' Nothing when there is no date. Times are stored in steps of about 3.33
                        ' ms, so a time ending in .001 seconds comes back as .000.
                        If dtfldProductLastWarning Is Nothing Then
                            .Add("@fldProductLastWarning", SqlDbType.DateTime).Value = DBNull.Value
                        Else
                            .Add("@fldProductLastWarning", SqlDbType.DateTime).Value = dtfldProductLastWarning
                        End If
                        If blnfldProductTriger Is Nothing Then
                            .Add("@fldProductTriger", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            .Add("@fldProductTriger", SqlDbType.Bit).Value = blnfldProductTriger
                        End If
                        If blnfldProductNonInventory Is Nothing Then
                            .Add("@fldProductNonInventory", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            .Add("@fldProductNonInventory", SqlDbType.Bit).Value = blnfldProductNonInventory
                        End If
                        ' Same DateTime limits as the last-warning field: DateTime.MinValue fails
                        ' the call, and Nothing stores NULL.
                        If dtfldProductLastPrint Is Nothing Then
                            .Add("@fldProductLastPrint", SqlDbType.DateTime).Value = DBNull.Value
                        Else
                            .Add("@fldProductLastPrint", SqlDbType.DateTime).Value = dtfldProductLastPrint
                        End If
                        If strfldProductLevelDays2 Is Nothing Then
                            .Add("@fldProductLevelDays2", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Add("@fldProductLevelDays2", SqlDbType.VarChar).Value = strfldProductLevelDays2
                        End If
                        If strfldProductLevelDays Is Nothing Then
                            .Add("@fldProductLevelDays", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Add("@fldProductLevelDays", SqlDbType.VarChar).Value = strfldProductLevelDays
                        End If
                        If decfldProductMaxLevel Is Nothing Then
                            .Add("@fldProductMaxLevel", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductMaxLevel", SqlDbType.Money).Value = decfldProductMaxLevel
                        End If
                        If decfldProductMinLevel2 Is Nothing Then
                            .Add("@fldProductMinLevel2", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductMinLevel2", SqlDbType.Money).Value = decfldProductMinLevel2
                        End If
                        If blnfldProductCounter Is Nothing Then
                            .Add("@fldProductCounter", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            .Add("@fldProductCounter", SqlDbType.Bit).Value = blnfldProductCounter
                        End If
                        If intfldProductShelfSize Is Nothing Then
                            .Add("@fldProductShelfSize", SqlDbType.Int).Value = DBNull.Value
                        Else
                            .Add("@fldProductShelfSize", SqlDbType.Int).Value = intfldProductShelfSize
                        End If
                        If intfldProductPicked Is Nothing Then
                            .Add("@fldProductPicked", SqlDbType.Int).Value = DBNull.Value
                        Else
                            .Add("@fldProductPicked", SqlDbType.Int).Value = intfldProductPicked
                        End If
                        ' Unlike the grade IDs, the location ID is nullable. Nothing clears it to
                        ' NULL instead of writing a number.
                        If lngfldProductLocationID Is Nothing Then
                            .Add("@fldProductLocationID", SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            .Add("@fldProductLocationID", SqlDbType.BigInt).Value = lngfldProductLocationID
                        End If
                        If strfldProductCustCode Is Nothing Then
                            .Add("@fldProductCustCode", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Add("@fldProductCustCode", SqlDbType.VarChar).Value = strfldProductCustCode
                        End If
                        If decfldProductPackets Is Nothing Then
                            .Add("@fldProductPackets", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductPackets", SqlDbType.Money).Value = decfldProductPackets
                        End If
                        If decfldProductPacked Is Nothing Then
                            .Add("@fldProductPacked", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductPacked", SqlDbType.Money).Value = decfldProductPacked
                        End If
                        ' No size is set on the VarChar parameters, so each one takes the length
                        ' of the value passed. Long free text such as allergens or ingredients is
                        ' sent in full. Under SqlClient's default settings, text longer than the
                        ' column makes SQL Server reject the statement, so none of the product's
                        ' fields are updated.
                        If strfldProductNutritionAllergens Is Nothing Then
                            .Add("@fldProductNutritionAllergens", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Add("@fldProductNutritionAllergens", SqlDbType.VarChar).Value = strfldProductNutritionAllergens
                        End If
                        If strfldProductNutritionIngredients Is Nothing Then
                            .Add("@fldProductNutritionIngredients", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Add("@fldProductNutritionIngredients", SqlDbType.VarChar).Value = strfldProductNutritionIngredients
                        End If
                        If decfldProductNutritionPotassium Is Nothing Then
                            .Add("@fldProductNutritionPotassium", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductNutritionPotassium", SqlDbType.Money).Value = decfldProductNutritionPotassium
                        End If
                        If decfldProductNutritionSodium Is Nothing Then
                            .Add("@fldProductNutritionSodium", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductNutritionSodium", SqlDbType.Money).Value = decfldProductNutritionSodium
                        End If
                        If decfldProductNutritionSugars Is Nothing Then
                            .Add("@fldProductNutritionSugars", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductNutritionSugars", SqlDbType.Money).Value = decfldProductNutritionSugars
                        End If
                        If decfldProductNutritionCarbTotal Is Nothing Then
                            .Add("@fldProductNutritionCarbTotal", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductNutritionCarbTotal", SqlDbType.Money).Value = decfldProductNutritionCarbTotal
                        End If
                        If decfldProductNutritionFat Is Nothing Then
                            .Add("@fldProductNutritionFat", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductNutritionFat", SqlDbType.Money).Value = decfldProductNutritionFat
                        End If
                        If decfldProductNutritionProtein Is Nothing Then
                            .Add("@fldProductNutritionProtein", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductNutritionProtein", SqlDbType.Money).Value = decfldProductNutritionProtein
                        End If
                        If decfldProductNutritionEnergy Is Nothing Then
                            .Add("@fldProductNutritionEnergy", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductNutritionEnergy", SqlDbType.Money).Value = decfldProductNutritionEnergy
                        End If
                        If decfldProductNutritionSize Is Nothing Then
                            .Add("@fldProductNutritionSize", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductNutritionSize", SqlDbType.Money).Value = decfldProductNutritionSize
                        End If
                        If decfldProductNutritionServes Is Nothing Then
                            .Add("@fldProductNutritionServes", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductNutritionServes", SqlDbType.Money).Value = decfldProductNutritionServes
                        End If
                        ' Category ID follows the location ID rule: Nothing writes NULL, and any
                        ' other value is written as given.
                        If lngfldProductCategoryID Is Nothing Then
                            .Add("@fldProductCategoryID", SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            .Add("@fldProductCategoryID", SqlDbType.BigInt).Value = lngfldProductCategoryID
                        End If
                        If decfldProductNutritionFatTotal Is Nothing Then
                            .Add("@fldProductNutritionFatTotal", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductNutritionFatTotal", SqlDbType.Money).Value = decfldProductNutritionFatTotal
                        End If
                        If strfldProductCustom3 Is Nothing Then
                            .Add("@fldProductCustom3", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Add("@fldProductCustom3", SqlDbType.VarChar).Value = strfldProductCustom3
                        End If
                        If strfldProductCustom2 Is Nothing Then
                            .Add("@fldProductCustom2", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Add("@fldProductCustom2", SqlDbType.VarChar).Value = strfldProductCustom2
                        End If
                        If strfldProductCustom1 Is Nothing Then
                            .Add("@fldProductCustom1", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Add("@fldProductCustom1", SqlDbType.VarChar).Value = strfldProductCustom1
                        End If
                        If strfldProductCustomText2 Is Nothing Then
                            .Add("@fldProductCustomText2", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Add("@fldProductCustomText2", SqlDbType.VarChar).Value = strfldProductCustomText2
                        End If
                        If strfldProductCustomText1 Is Nothing Then
                            .Add("@fldProductCustomText1", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Add("@fldProductCustomText1", SqlDbType.VarChar).Value = strfldProductCustomText1
                        End If
                        If decfldProductPackedWeight Is Nothing Then
                            .Add("@fldProductPackedWeight", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductPackedWeight", SqlDbType.Money).Value = decfldProductPackedWeight
                        End If
                        ' The retail cost and all ten retail prices are sent as Money and keep
                        ' four decimal places. Each is NULL only when its argument is Nothing.
                        If decfldPriceRetailCost Is Nothing Then
                            .Add("@fldPriceRetailCost", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldPriceRetailCost", SqlDbType.Money).Value = decfldPriceRetailCost
                        End If
                        If decfldPriceRetailPrice1 Is Nothing Then
                            .Add("@fldPriceRetailPrice1", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldPriceRetailPrice1", SqlDbType.Money).Value = decfldPriceRetailPrice1
                        End If
                        If decfldPriceRetailPrice2 Is Nothing Then
                            .Add("@fldPriceRetailPrice2", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldPriceRetailPrice2", SqlDbType.Money).Value = decfldPriceRetailPrice2
                        End If
                        If decfldPriceRetailPrice3 Is Nothing Then
                            .Add("@fldPriceRetailPrice3", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldPriceRetailPrice3", SqlDbType.Money).Value = decfldPriceRetailPrice3
                        End If
                        If decfldPriceRetailPrice4 Is Nothing Then
                            .Add("@fldPriceRetailPrice4", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldPriceRetailPrice4", SqlDbType.Money).Value = decfldPriceRetailPrice4
                        End If
                        If decfldPriceRetailPrice5 Is Nothing Then
                            .Add("@fldPriceRetailPrice5", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldPriceRetailPrice5", SqlDbType.Money).Value = decfldPriceRetailPrice5
                        End If
                        If decfldPriceRetailPrice6 Is Nothing Then
                            .Add("@fldPriceRetailPrice6", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldPriceRetailPrice6", SqlDbType.Money).Value = decfldPriceRetailPrice6
                        End If
                        If strfldProductRetailReadyDescription Is Nothing Then
                            .Add("@fldProductRetailReadyDescription", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Add("@fldProductRetailReadyDescription", SqlDbType.VarChar).Value = strfldProductRetailReadyDescription
                        End If
                        If strfldProductRetailReadyPackage Is Nothing Then
                            .Add("@fldProductRetailReadyPackage", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Add("@fldProductRetailReadyPackage", SqlDbType.VarChar).Value = strfldProductRetailReadyPackage
                        End If
                        If intfldProductPickedTarget Is Nothing Then
                            .Add("@fldProductPickedTarget", SqlDbType.Int).Value = DBNull.Value
                        Else
                            .Add("@fldProductPickedTarget", SqlDbType.Int).Value = intfldProductPickedTarget
                        End If
                        If decfldProductPickedTargetWeight Is Nothing Then
                            .Add("@fldProductPickedTargetWeight", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductPickedTargetWeight", SqlDbType.Money).Value = decfldProductPickedTargetWeight
                        End If
                        If decfldProductRetailReadyFixWeight Is Nothing Then
                            .Add("@fldProductRetailReadyFixWeight", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductRetailReadyFixWeight", SqlDbType.Money).Value = decfldProductRetailReadyFixWeight
                        End If
                        If blnfldProductPiecesDependent Is Nothing Then
                            .Add("@fldProductPiecesDependent", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            .Add("@fldProductPiecesDependent", SqlDbType.Bit).Value = blnfldProductPiecesDependent
                        End If
                        If decfldPriceRetailPrice7 Is Nothing Then
                            .Add("@fldPriceRetailPrice7", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldPriceRetailPrice7", SqlDbType.Money).Value = decfldPriceRetailPrice7
                        End If
                        If decfldPriceRetailPrice8 Is Nothing Then
                            .Add("@fldPriceRetailPrice8", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldPriceRetailPrice8", SqlDbType.Money).Value = decfldPriceRetailPrice8
                        End If
                        If decfldPriceRetailPrice9 Is Nothing Then
                            .Add("@fldPriceRetailPrice9", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldPriceRetailPrice9", SqlDbType.Money).Value = decfldPriceRetailPrice9
                        End If
                        If decfldPriceRetailPrice10 Is Nothing Then
                            .Add("@fldPriceRetailPrice10", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldPriceRetailPrice10", SqlDbType.Money).Value = decfldPriceRetailPrice10
                        End If
                        If blnfldProductHideReplenishment Is Nothing Then
                            .Add("@fldProductHideReplenishment", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            .Add("@fldProductHideReplenishment", SqlDbType.Bit).Value = blnfldProductHideReplenishment
                        End If
                        If intfldProductWarningDays Is Nothing Then
                            .Add("@fldProductWarningDays", SqlDbType.Int).Value = DBNull.Value
                        Else
                            .Add("@fldProductWarningDays", SqlDbType.Int).Value = intfldProductWarningDays
                        End If
                        ' Frozen and export are nullable bits, and Nothing stores NULL rather than
                        ' False.
                        If blnfldProductFrozen Is Nothing Then
                            .Add("@fldProductFrozen", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            .Add("@fldProductFrozen", SqlDbType.Bit).Value = blnfldProductFrozen
                        End If
                        If blnfldProductExport Is Nothing Then
                            .Add("@fldProductExport", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            .Add("@fldProductExport", SqlDbType.Bit).Value = blnfldProductExport
                        End If

                        ' Like the other grade IDs above, these two are plain Int64. They are
                        ' always written and can never be cleared to NULL through this method.
                        .Add("@fldMSAShabuShabuGradeID", SqlDbType.BigInt).Value = lngfldMSAShabuShabuGradeID
                        .Add("@fldMSAYakinikuGradeID", SqlDbType.BigInt).Value = lngfldMSAYakinikuGradeID
                        ' ProductIsSynch is written on every call. Nothing stores NULL rather than
                        ' False, and a given value replaces whatever the record held.
                        If blnProductIsSynch Is Nothing Then
                            .Add("@ProductIsSynch", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            .Add("@ProductIsSynch", SqlDbType.Bit).Value = blnProductIsSynch
                        End If
                        ' ProductLabel is the only text sent as NVarChar, so it carries Unicode
                        ' characters unchanged. The VarChar fields are converted to the database's
                        ' non-Unicode code page, and characters that code page lacks may not
                        ' survive.
                        If strProductLabel Is Nothing Then
                            .Add("@ProductLabel", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            .Add("@ProductLabel", SqlDbType.NVarChar).Value = strProductLabel
                        End If
                        ' No Precision or Scale is set on this Decimal parameter, so SqlClient
                        ' takes them from each value. 12.5 goes as scale 1 and 12.500 as scale 3.
                        ' Unlike the Money fields, more than four decimal places can reach the
                        ' server here. The column's own type then decides what is kept.
                        If decProductMinPrice Is Nothing Then
                            .Add("@ProductMinPrice", SqlDbType.Decimal).Value = DBNull.Value
                        Else
                            .Add("@ProductMinPrice", SqlDbType.Decimal).Value = decProductMinPrice
                        End If
                        ' ProductPrice2 is Decimal while fldProductPrice is Money. The same amount
                        ' can therefore arrive at the two columns with a different number of
                        ' decimal places.
                        If decProductPrice2 Is Nothing Then
                            .Add("@ProductPrice2", SqlDbType.Decimal).Value = DBNull.Value
                        Else
                            .Add("@ProductPrice2", SqlDbType.Decimal).Value = decProductPrice2
                        End If
                        If strfldProductCustom4 Is Nothing Then
                            .Add("@fldProductCustom4", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Add("@fldProductCustom4", SqlDbType.VarChar).Value = strfldProductCustom4
                        End If
                        If strfldProductCustom5 Is Nothing Then
                            .Add("@fldProductCustom5", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Add("@fldProductCustom5", SqlDbType.VarChar).Value = strfldProductCustom5
                        End If

                        ' The colour values are sent as Char with no size set, so the length of
                        ' each string decides the parameter length.
                        If strProductPosForeColor Is Nothing Then
                            .Add("@ProductPosForeColor", SqlDbType.Char).Value = DBNull.Value
                        Else
                            .Add("@ProductPosForeColor", SqlDbType.Char).Value = strProductPosForeColor
                        End If
                        If strProductPosBackColor Is Nothing Then
                            .Add("@ProductPosBackColor", SqlDbType.Char).Value = DBNull.Value
                        Else
                            .Add("@ProductPosBackColor", SqlDbType.Char).Value = strProductPosBackColor
                        End If
                        ' Nothing stores a NULL sort order. In an ascending ORDER BY, SQL Server
                        ' places NULLs before every number, so such products sort ahead of ones
                        ' with position 0 or 1.
                        If intProductPosSortOrder Is Nothing Then
                            .Add("@ProductPosSortOrder", SqlDbType.Int).Value = DBNull.Value
                        Else
                            .Add("@ProductPosSortOrder", SqlDbType.Int).Value = intProductPosSortOrder
                        End If
                        End With

                        ' Execute command
                        SQLCommand.ExecuteNonQuery()
                    End Using ' SQLCommand

                    ' Close connection
                    SQLConnection.Close()

                End Using ' SQLConnection
                ' Re-throw ThreadAbortException
            Catch thrEx As Threading.ThreadAbortException
                ' Only the first matching Catch runs, so this handler has to stay above the
                ' general one. Without it, a thread abort would be logged and wrapped like any
                ' other error. The bare Throw passes the original exception on with its stack
                ' trace intact.
                TraceObject.Exception(thrEx)
                Throw
            Catch ex As Exception
                ' Every other failure lands here. That covers a failed Open, the 5-second command
                ' timeout, a unique key conflict, an unsupplied parameter and a value out of
                ' range. Each is logged and then wrapped in an ApplicationException whose message
                ' starts with the method name. The outer type is always the same, so a caller that
                ' must tell a timeout from a key conflict has to look at InnerException, such as a
                ' SqlException and its Number. Nothing is retried.
                TraceObject.Exception(ex)
                ' Throw new ApplicationException
                Throw New ApplicationException("clsDbPRODUCT.Update: Error updating record in table ""PRODUCT"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

#End Region

End Class
