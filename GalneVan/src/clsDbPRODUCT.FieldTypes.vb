' Declares one SqlDbType constant for each product column, named with the FieldType prefix
' followed by the column name as it stands. Const members are implicitly Shared, so callers read
' them through the class name without an instance, and nothing can change them at run time. Most
' names carry the fld prefix, but the last few do not, so each must be spelled exactly as
' declared. Const values are copied into any assembly that references them, so a type changed here
' reaches other assemblies only after they are rebuilt.
Option Strict Off
Option Explicit On
Imports System.Data
Partial Public NotInheritable Class clsDbPRODUCT
    
    ''' <summary>
    ''' VarChar is the non-Unicode string type, so characters outside the column's code page can be
    ''' altered when stored; compare the NVarChar used for ProductLabel. The constant fixes only the
    ''' type, not the length.
    ''' </summary>
    Public Const FieldTypefldProductCode As SqlDbType = System.Data.SqlDbType.VarChar
	
	''' <summary>
	''' BigInt maps to Int64, so the barcode is held as a number rather than text, and any leading
	''' zeros are lost; for example, 0012345 comes back as 12345.
	''' </summary>
	Public Const FieldTypefldProductEANBarcode As SqlDbType = System.Data.SqlDbType.BigInt
	
    Public Const FieldTypefldProductGeneralStatement As SqlDbType = System.Data.SqlDbType.VarChar
	
    Public Const FieldTypefldProductDescription As SqlDbType = System.Data.SqlDbType.VarChar
	
	''' <summary>
	''' Money maps to .NET Decimal and always keeps four decimal places, so a weight of 2.5 is
	''' stored as 2.5000. The minimum and maximum weights below use the same type, so comparisons
	''' among the three never mix numeric types.
	''' </summary>
	Public Const FieldTypefldProductFixWeight As SqlDbType = System.Data.SqlDbType.Money
	
	
	Public Const FieldTypefldProductMinWeight As SqlDbType = System.Data.SqlDbType.Money
	
	
	Public Const FieldTypefldProductMaxWeight As SqlDbType = System.Data.SqlDbType.Money
	
	''' <summary>
	''' SmallInt maps to Int16, whose range is -32768 to 32767; a grade of 40000 would overflow
	''' rather than be stored.
	''' </summary>
	Public Const FieldTypefldProductMSAGrade As SqlDbType = System.Data.SqlDbType.SmallInt
	
    Public Const FieldTypefldProductHungStyle As SqlDbType = System.Data.SqlDbType.VarChar
	
	''' <summary>
	''' Each grade ID here is a BigInt (Int64), a wider type than the SmallInt used for the
	''' product's own grade above.
	''' </summary>
	Public Const FieldTypefldMSAGrillGradeID As SqlDbType = System.Data.SqlDbType.BigInt
	
	Public Const FieldTypefldMSACornGradeID As SqlDbType = System.Data.SqlDbType.BigInt
	
	Public Const FieldTypefldMSARoastGradeID As SqlDbType = System.Data.SqlDbType.BigInt
	
	Public Const FieldTypefldMSAStirFryGradeID As SqlDbType = System.Data.SqlDbType.BigInt
	
	Public Const FieldTypefldMSASlowCookGradeID As SqlDbType = System.Data.SqlDbType.BigInt
	
	Public Const FieldTypefldMSAThinSliceGradeID As SqlDbType = System.Data.SqlDbType.BigInt
	
	''' <summary>
	''' Bit maps to Boolean, storing True as 1 and False as 0.
	''' </summary>
	Public Const FieldTypefldProductActive As SqlDbType = System.Data.SqlDbType.Bit
	
	Public Const FieldTypefldProductEnterPieces As SqlDbType = System.Data.SqlDbType.Bit
	
	Public Const FieldTypefldProductPrice As SqlDbType = System.Data.SqlDbType.Money
	
	Public Const FieldTypefldProductUseExpiry As SqlDbType = System.Data.SqlDbType.Bit
	
	Public Const FieldTypefldProductTareWeight As SqlDbType = System.Data.SqlDbType.Money
	
	''' <summary>
	''' Int maps to Int32, a narrower type than the BigInt used for the grade, location and category
	''' IDs.
	''' </summary>
	Public Const FieldTypefldProductTypeID As SqlDbType = System.Data.SqlDbType.Int
	
	Public Const FieldTypefldProductTax As SqlDbType = System.Data.SqlDbType.Bit
	
	Public Const FieldTypefldProductWeightBase As SqlDbType = System.Data.SqlDbType.Bit
	
	Public Const FieldTypefldSpecieCode As SqlDbType = System.Data.SqlDbType.SmallInt
	
    Public Const FieldTypefldProductPackage As SqlDbType = System.Data.SqlDbType.VarChar
	
    Public Const FieldTypefldProductGrade As SqlDbType = System.Data.SqlDbType.VarChar
	
    Public Const FieldTypefldProductAccountingCode As SqlDbType = System.Data.SqlDbType.VarChar
	
	Public Const FieldTypefldProductMinLevel As SqlDbType = System.Data.SqlDbType.Money
	
	Public Const FieldTypefldProductValue As SqlDbType = System.Data.SqlDbType.Money
	
	Public Const FieldTypefldProductLevel As SqlDbType = System.Data.SqlDbType.Money
	
	Public Const FieldTypefldProductPieces As SqlDbType = System.Data.SqlDbType.Int
	
	Public Const FieldTypefldProductLevelWeight As SqlDbType = System.Data.SqlDbType.Money
	
	Public Const FieldTypefldProductMaxLevel2 As SqlDbType = System.Data.SqlDbType.Money
	
	''' <summary>
	''' SQL Server datetime rounds time to steps of about 3.33 milliseconds, so a value read back
	''' can differ slightly from the one written, and exact equality checks against the source value
	''' can fail.
	''' </summary>
	Public Const FieldTypefldProductLastWarning As SqlDbType = System.Data.SqlDbType.DateTime
	
	Public Const FieldTypefldProductTriger As SqlDbType = System.Data.SqlDbType.Bit
	
	Public Const FieldTypefldProductNonInventory As SqlDbType = System.Data.SqlDbType.Bit
	
	Public Const FieldTypefldProductLastPrint As SqlDbType = System.Data.SqlDbType.DateTime
	
    ''' <summary>
    ''' Both level-days columns are typed as text rather than as a number, so any arithmetic on them
    ''' first needs a conversion.
    ''' </summary>
    Public Const FieldTypefldProductLevelDays2 As SqlDbType = System.Data.SqlDbType.VarChar
	
    Public Const FieldTypefldProductLevelDays As SqlDbType = System.Data.SqlDbType.VarChar
	
	Public Const FieldTypefldProductMaxLevel As SqlDbType = System.Data.SqlDbType.Money
	
	Public Const FieldTypefldProductMinLevel2 As SqlDbType = System.Data.SqlDbType.Money
	
	Public Const FieldTypefldProductCounter As SqlDbType = System.Data.SqlDbType.Bit
	
	Public Const FieldTypefldProductShelfSize As SqlDbType = System.Data.SqlDbType.Int
	
	Public Const FieldTypefldProductPicked As SqlDbType = System.Data.SqlDbType.Int
	
	Public Const FieldTypefldProductLocationID As SqlDbType = System.Data.SqlDbType.BigInt
	
    Public Const FieldTypefldProductCustCode As SqlDbType = System.Data.SqlDbType.VarChar
	
	Public Const FieldTypefldProductPackets As SqlDbType = System.Data.SqlDbType.Money
	
	Public Const FieldTypefldProductPacked As SqlDbType = System.Data.SqlDbType.Money
	
    ''' <summary>
    ''' Allergens and ingredients are text, while every other nutrition value in this group is
    ''' Money, with four decimal places.
    ''' </summary>
    Public Const FieldTypefldProductNutritionAllergens As SqlDbType = System.Data.SqlDbType.VarChar
	
    Public Const FieldTypefldProductNutritionIngredients As SqlDbType = System.Data.SqlDbType.VarChar
	
	Public Const FieldTypefldProductNutritionPotassium As SqlDbType = System.Data.SqlDbType.Money
	
	Public Const FieldTypefldProductNutritionSodium As SqlDbType = System.Data.SqlDbType.Money
	
	Public Const FieldTypefldProductNutritionSugars As SqlDbType = System.Data.SqlDbType.Money
	
	Public Const FieldTypefldProductNutritionCarbTotal As SqlDbType = System.Data.SqlDbType.Money
	
	Public Const FieldTypefldProductNutritionFat As SqlDbType = System.Data.SqlDbType.Money
	
	Public Const FieldTypefldProductNutritionProtein As SqlDbType = System.Data.SqlDbType.Money
	
	Public Const FieldTypefldProductNutritionEnergy As SqlDbType = System.Data.SqlDbType.Money
	
	Public Const FieldTypefldProductNutritionSize As SqlDbType = System.Data.SqlDbType.Money
	
	Public Const FieldTypefldProductNutritionServes As SqlDbType = System.Data.SqlDbType.Money
	
    Public Const FieldTypefldProductCategoryID As SqlDbType = System.Data.SqlDbType.BigInt
	
	Public Const FieldTypefldProductNutritionFatTotal As SqlDbType = System.Data.SqlDbType.Money
	
    Public Const FieldTypefldProductCustom3 As SqlDbType = System.Data.SqlDbType.VarChar
	
    Public Const FieldTypefldProductCustom2 As SqlDbType = System.Data.SqlDbType.VarChar
	
    Public Const FieldTypefldProductCustom1 As SqlDbType = System.Data.SqlDbType.VarChar
	
    Public Const FieldTypefldProductCustomText2 As SqlDbType = System.Data.SqlDbType.VarChar
	
	Public Const FieldTypefldProductCustomText1 As SqlDbType = System.Data.SqlDbType.VarChar
	
	Public Const FieldTypefldProductPackedWeight As SqlDbType = System.Data.SqlDbType.Money
	
    ''' <summary>
    ''' Retail prices 1 to 6 are declared here, and 7 to 10 follow further down; all ten share the
    ''' Money type.
    ''' </summary>
    Public Const FieldTypefldPriceRetailCost As SqlDbType = System.Data.SqlDbType.Money
	
    Public Const FieldTypefldPriceRetailPrice1 As SqlDbType = System.Data.SqlDbType.Money
	
    Public Const FieldTypefldPriceRetailPrice2 As SqlDbType = System.Data.SqlDbType.Money
	
    Public Const FieldTypefldPriceRetailPrice3 As SqlDbType = System.Data.SqlDbType.Money
	
    Public Const FieldTypefldPriceRetailPrice4 As SqlDbType = System.Data.SqlDbType.Money
	
    Public Const FieldTypefldPriceRetailPrice5 As SqlDbType = System.Data.SqlDbType.Money
	
    Public Const FieldTypefldPriceRetailPrice6 As SqlDbType = System.Data.SqlDbType.Money
	
    Public Const FieldTypefldProductRetailReadyDescription As SqlDbType = System.Data.SqlDbType.VarChar
	
    Public Const FieldTypefldProductRetailReadyPackage As SqlDbType = System.Data.SqlDbType.VarChar
	
	Public Const FieldTypefldProductPickedTarget As SqlDbType = System.Data.SqlDbType.Int
	
	Public Const FieldTypefldProductPickedTargetWeight As SqlDbType = System.Data.SqlDbType.Money
	
	Public Const FieldTypefldProductRetailReadyFixWeight As SqlDbType = System.Data.SqlDbType.Money
	
	Public Const FieldTypefldProductPiecesDependent As SqlDbType = System.Data.SqlDbType.Bit
	
    ''' <summary>
    ''' These continue the retail price series started above and use the same Money type, so code
    ''' that handles the series can treat all ten alike.
    ''' </summary>
    Public Const FieldTypefldPriceRetailPrice7 As SqlDbType = System.Data.SqlDbType.Money
	
    Public Const FieldTypefldPriceRetailPrice8 As SqlDbType = System.Data.SqlDbType.Money
	
    Public Const FieldTypefldPriceRetailPrice9 As SqlDbType = System.Data.SqlDbType.Money
	
    Public Const FieldTypefldPriceRetailPrice10 As SqlDbType = System.Data.SqlDbType.Money
	
	Public Const FieldTypefldProductHideReplenishment As SqlDbType = System.Data.SqlDbType.Bit
	
	Public Const FieldTypefldProductWarningDays As SqlDbType = System.Data.SqlDbType.Int
	
	Public Const FieldTypefldProductFrozen As SqlDbType = System.Data.SqlDbType.Bit
	
	Public Const FieldTypefldProductExport As SqlDbType = System.Data.SqlDbType.Bit
	
	Public Const FieldTypefldMSAShabuShabuGradeID As SqlDbType = System.Data.SqlDbType.BigInt
	
	Public Const FieldTypefldMSAYakinikuGradeID As SqlDbType = System.Data.SqlDbType.BigInt
	
	''' <summary>
	''' From here onward, several names drop the fld prefix, so these constants do not follow the
	''' pattern of the ones above.
	''' </summary>
	Public Const FieldTypeProductIsSynch As SqlDbType = System.Data.SqlDbType.Bit
	
	
	''' <summary>
	''' NVarChar stores Unicode at two bytes per character, unlike the VarChar columns elsewhere in
	''' this class.
	''' </summary>
	Public Const FieldTypeProductLabel As SqlDbType = System.Data.SqlDbType.NVarChar
	
	
	''' <summary>
	''' Decimal, unlike Money, has no fixed scale; its precision and scale come from the parameter
	''' or the column, so the number of decimal places kept is not always four.
	''' </summary>
	Public Const FieldTypeProductMinPrice As SqlDbType = System.Data.SqlDbType.Decimal
	
	
	Public Const FieldTypeProductPrice2 As SqlDbType = System.Data.SqlDbType.Decimal
	
	Public Const FieldTypefldProductCustom4 As SqlDbType = System.Data.SqlDbType.VarChar
	
	Public Const FieldTypefldProductCustom5 As SqlDbType = System.Data.SqlDbType.VarChar
	
    ''' <summary>
    ''' Char is fixed-length, so shorter values are padded with trailing spaces; "Red" in a
    ''' ten-character column comes back as "Red" plus seven spaces and may need trimming before
    ''' comparison.
    ''' </summary>
    Public Const FieldTypeProductPosForeColor As SqlDbType = System.Data.SqlDbType.Char
	
    Public Const FieldTypeProductPosBackColor As SqlDbType = System.Data.SqlDbType.Char
	
	''' <summary>
	''' Int maps to Int32, so the sort order can be negative as well as positive.
	''' </summary>
	Public Const FieldTypeProductPosSortOrder As SqlDbType = System.Data.SqlDbType.Int
	
End Class
