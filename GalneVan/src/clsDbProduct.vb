' Pairs each product column's database name with its SqlDbType, so SQL text and typed parameters
' can share one spelling and one type per column. Every column appears as two constants: FieldName
' plus a suffix, whose string value repeats that suffix exactly, and FieldType plus the same
' suffix. The two halves of a pair sit next to each other and must be changed together: renaming a
' column means editing the string, and retyping it means editing the matching SqlDbType. The class
' is NotInheritable and holds no instance state, and VB Const members are implicitly Shared, so
' callers read them as clsDbProduct.FieldNamefldProductCode without creating an object.
Partial Public NotInheritable Class clsDbProduct
    ''' <summary>
    ''' Because these are Const, each string is copied into every compiled caller at build time. A
    ''' changed value here reaches other assemblies only after they are rebuilt.
    ''' </summary>
    Public Const FieldNamefldProductCode As String = "fldProductCode"
    ''' <summary>
    ''' VarChar maps to a .NET String sent as non-Unicode text. Characters outside the collation's
    ''' code page can be altered on storage, unlike the NVarChar used for ProductLabel near the end.
    ''' </summary>
    Public Const FieldTypefldProductCode As SqlDbType = SqlDbType.VarChar

    Public Const FieldNamefldProductEANBarcode As String = "fldProductEANBarcode"
    ''' <summary>
    ''' BigInt maps to Int64, so the barcode is held as a number rather than text. Leading zeros are
    ''' not kept: a code read as "0123456789012" is stored and returned as 123456789012, and callers
    ''' that need a fixed digit count must pad it back.
    ''' </summary>
    Public Const FieldTypefldProductEANBarcode As SqlDbType = SqlDbType.BigInt

    Public Const FieldNamefldProductGeneralStatement As String = "fldProductGeneralStatement"
    Public Const FieldTypefldProductGeneralStatement As SqlDbType = SqlDbType.VarChar

    Public Const FieldNamefldProductDescription As String = "fldProductDescription"
    Public Const FieldTypefldProductDescription As SqlDbType = SqlDbType.VarChar

    Public Const FieldNamefldProductFixWeight As String = "fldProductFixWeight"
    ''' <summary>
    ''' Money is fixed-point with four decimal places and maps to .NET Decimal. A weight of 1.23456
    ''' is stored as 1.2346, and every weight, level, nutrition and price column below marked Money
    ''' keeps the same four-place limit.
    ''' </summary>
    Public Const FieldTypefldProductFixWeight As SqlDbType = SqlDbType.Money

    Public Const FieldNamefldProductMinWeight As String = "fldProductMinWeight"
    Public Const FieldTypefldProductMinWeight As SqlDbType = SqlDbType.Money

    Public Const FieldNamefldProductMaxWeight As String = "fldProductMaxWeight"
    Public Const FieldTypefldProductMaxWeight As SqlDbType = SqlDbType.Money

    Public Const FieldNamefldProductMSAGrade As String = "fldProductMSAGrade"
    ''' <summary>
    ''' SmallInt maps to Int16, with a range of -32768 to 32767. A value of 40000 fails when
    ''' assigned to a parameter of this type, and fldSpecieCode further down has the same limit.
    ''' </summary>
    Public Const FieldTypefldProductMSAGrade As SqlDbType = SqlDbType.SmallInt

    Public Const FieldNamefldProductHungStyle As String = "fldProductHungStyle"
    Public Const FieldTypefldProductHungStyle As SqlDbType = SqlDbType.VarChar

    Public Const FieldNamefldMSAGrillGradeID As String = "fldMSAGrillGradeID"
    ''' <summary>
    ''' This and the other MSA grade ID columns, including ShabuShabu and Yakiniku further down, are
    ''' BigInt. Values read from them are Int64, so holding them in a VB Integer can overflow.
    ''' </summary>
    Public Const FieldTypefldMSAGrillGradeID As SqlDbType = SqlDbType.BigInt

    Public Const FieldNamefldMSACornGradeID As String = "fldMSACornGradeID"
    Public Const FieldTypefldMSACornGradeID As SqlDbType = SqlDbType.BigInt

    Public Const FieldNamefldMSARoastGradeID As String = "fldMSARoastGradeID"
    Public Const FieldTypefldMSARoastGradeID As SqlDbType = SqlDbType.BigInt

    Public Const FieldNamefldMSAStirFryGradeID As String = "fldMSAStirFryGradeID"
    Public Const FieldTypefldMSAStirFryGradeID As SqlDbType = SqlDbType.BigInt

    Public Const FieldNamefldMSASlowCookGradeID As String = "fldMSASlowCookGradeID"
    Public Const FieldTypefldMSASlowCookGradeID As SqlDbType = SqlDbType.BigInt

    Public Const FieldNamefldMSAThinSliceGradeID As String = "fldMSAThinSliceGradeID"
    Public Const FieldTypefldMSAThinSliceGradeID As SqlDbType = SqlDbType.BigInt

    Public Const FieldNamefldProductActive As String = "fldProductActive"
    ''' <summary>
    ''' Bit maps to Boolean. The type alone does not say whether the column allows NULL, so readers
    ''' should not assume every row yields True or False.
    ''' </summary>
    Public Const FieldTypefldProductActive As SqlDbType = SqlDbType.Bit

    Public Const FieldNamefldProductEnterPieces As String = "fldProductEnterPieces"
    Public Const FieldTypefldProductEnterPieces As SqlDbType = SqlDbType.Bit

    Public Const FieldNamefldProductPrice As String = "fldProductPrice"
    Public Const FieldTypefldProductPrice As SqlDbType = SqlDbType.Money

    Public Const FieldNamefldProductUseExpiry As String = "fldProductUseExpiry"
    Public Const FieldTypefldProductUseExpiry As SqlDbType = SqlDbType.Bit

    Public Const FieldNamefldProductTareWeight As String = "fldProductTareWeight"
    Public Const FieldTypefldProductTareWeight As SqlDbType = SqlDbType.Money

    Public Const FieldNamefldProductTypeID As String = "fldProductTypeID"
    ''' <summary>
    ''' Unlike the BigInt ID columns above and fldProductCategoryID below, this ID is Int, which
    ''' maps to Int32. Code that handles all product IDs alike must keep the two widths apart.
    ''' </summary>
    Public Const FieldTypefldProductTypeID As SqlDbType = SqlDbType.Int

    Public Const FieldNamefldProductTax As String = "fldProductTax"
    Public Const FieldTypefldProductTax As SqlDbType = SqlDbType.Bit

    Public Const FieldNamefldProductWeightBase As String = "fldProductWeightBase"
    Public Const FieldTypefldProductWeightBase As SqlDbType = SqlDbType.Bit

    Public Const FieldNamefldSpecieCode As String = "fldSpecieCode"
    Public Const FieldTypefldSpecieCode As SqlDbType = SqlDbType.SmallInt

    Public Const FieldNamefldProductPackage As String = "fldProductPackage"
    Public Const FieldTypefldProductPackage As SqlDbType = SqlDbType.VarChar

    Public Const FieldNamefldProductGrade As String = "fldProductGrade"
    Public Const FieldTypefldProductGrade As SqlDbType = SqlDbType.VarChar

    Public Const FieldNamefldProductAccountingCode As String = "fldProductAccountingCode"
    Public Const FieldTypefldProductAccountingCode As SqlDbType = SqlDbType.VarChar

    Public Const FieldNamefldProductMinLevel As String = "fldProductMinLevel"
    Public Const FieldTypefldProductMinLevel As SqlDbType = SqlDbType.Money

    Public Const FieldNamefldProductValue As String = "fldProductValue"
    Public Const FieldTypefldProductValue As SqlDbType = SqlDbType.Money

    Public Const FieldNamefldProductLevel As String = "fldProductLevel"
    Public Const FieldTypefldProductLevel As SqlDbType = SqlDbType.Money

    Public Const FieldNamefldProductPieces As String = "fldProductPieces"
    Public Const FieldTypefldProductPieces As SqlDbType = SqlDbType.Int

    Public Const FieldNamefldProductMinLevel2 As String = "fldProductMinLevel2"
    ''' <summary>
    ''' This column has the same Money type as fldProductMinLevel and is a separate column, so both
    ''' name constants must be used where both are read or written.
    ''' </summary>
    Public Const FieldTypefldProductMinLevel2 As SqlDbType = SqlDbType.Money

    Public Const FieldNamefldProductMaxLevel As String = "fldProductMaxLevel"
    Public Const FieldTypefldProductMaxLevel As SqlDbType = SqlDbType.Money

    Public Const FieldNamefldProductLevelDays As String = "fldProductLevelDays"
    ''' <summary>
    ''' Both LevelDays columns are VarChar rather than a numeric type, so their contents reach the
    ''' caller as strings. Any parsing into numbers is left to the caller.
    ''' </summary>
    Public Const FieldTypefldProductLevelDays As SqlDbType = SqlDbType.VarChar

    Public Const FieldNamefldProductLevelDays2 As String = "fldProductLevelDays2"
    Public Const FieldTypefldProductLevelDays2 As SqlDbType = SqlDbType.VarChar

    Public Const FieldNamefldProductLastPrint As String = "fldProductLastPrint"
    ''' <summary>
    ''' SqlDbType.DateTime targets SQL datetime, which rounds times to steps of about 3.33
    ''' milliseconds. A .NET DateTime with finer ticks comes back slightly changed, so an exact
    ''' equality check after a round trip can fail. fldProductLastWarning has the same behaviour.
    ''' </summary>
    Public Const FieldTypefldProductLastPrint As SqlDbType = SqlDbType.DateTime

    Public Const FieldNamefldProductTriger As String = "fldProductTriger"
    Public Const FieldTypefldProductTriger As SqlDbType = SqlDbType.Bit

    Public Const FieldNamefldProductLastWarning As String = "fldProductLastWarning"
    Public Const FieldTypefldProductLastWarning As SqlDbType = SqlDbType.DateTime

    Public Const FieldNamefldProductMaxLevel2 As String = "fldProductMaxLevel2"
    Public Const FieldTypefldProductMaxLevel2 As SqlDbType = SqlDbType.Money

    Public Const FieldNamefldProductLevelWeight As String = "fldProductLevelWeight"
    Public Const FieldTypefldProductLevelWeight As SqlDbType = SqlDbType.Money

    Public Const FieldNamefldProductCounter As String = "fldProductCounter"
    Public Const FieldTypefldProductCounter As SqlDbType = SqlDbType.Bit

    Public Const FieldNamefldProductShelfSize As String = "fldProductShelfSize"
    Public Const FieldTypefldProductShelfSize As SqlDbType = SqlDbType.Int

    Public Const FieldNamefldProductPicked As String = "fldProductPicked"
    ''' <summary>
    ''' fldProductPicked is a whole-number Int, while fldProductPacked and fldProductPackets below
    ''' are Money and accept four-place fractions. The types of neighbouring pairs differ and must
    ''' not be copied from one another.
    ''' </summary>
    Public Const FieldTypefldProductPicked As SqlDbType = SqlDbType.Int

    Public Const FieldNamefldProductLocationID As String = "fldProductLocationID"
    Public Const FieldTypefldProductLocationID As SqlDbType = SqlDbType.BigInt

    Public Const FieldNamefldProductCustCode As String = "fldProductCustCode"
    Public Const FieldTypefldProductCustCode As SqlDbType = SqlDbType.VarChar

    Public Const FieldNamefldProductNonInventory As String = "fldProductNonInventory"
    Public Const FieldTypefldProductNonInventory As SqlDbType = SqlDbType.Bit

    Public Const FieldNamefldProductPackets As String = "fldProductPackets"
    ''' <summary>
    ''' As Money, this column accepts a fractional value such as 2.5. Code that treats it as a whole
    ''' count must round or truncate it itself.
    ''' </summary>
    Public Const FieldTypefldProductPackets As SqlDbType = SqlDbType.Money

    Public Const FieldNamefldProductPacked As String = "fldProductPacked"
    Public Const FieldTypefldProductPacked As SqlDbType = SqlDbType.Money

    Public Const FieldNamefldProductPackedWeight As String = "fldProductPackedWeight"
    Public Const FieldTypefldProductPackedWeight As SqlDbType = SqlDbType.Money

    Public Const FieldNamefldProductNutritionAllergens As String = "fldProductNutritionAllergens"
    Public Const FieldTypefldProductNutritionAllergens As SqlDbType = SqlDbType.VarChar

    Public Const FieldNamefldProductNutritionIngredients As String = "fldProductNutritionIngredients"
    Public Const FieldTypefldProductNutritionIngredients As SqlDbType = SqlDbType.VarChar

    Public Const FieldNamefldProductNutritionPotassium As String = "fldProductNutritionPotassium"
    ''' <summary>
    ''' All nutrition figures from here to fldProductNutritionServes are Money. Each one is
    ''' therefore limited to four decimal places, and 0.12345 is stored as 0.1235.
    ''' </summary>
    Public Const FieldTypefldProductNutritionPotassium As SqlDbType = SqlDbType.Money

    Public Const FieldNamefldProductNutritionSodium As String = "fldProductNutritionSodium"
    Public Const FieldTypefldProductNutritionSodium As SqlDbType = SqlDbType.Money

    Public Const FieldNamefldProductNutritionSugars As String = "fldProductNutritionSugars"
    Public Const FieldTypefldProductNutritionSugars As SqlDbType = SqlDbType.Money

    Public Const FieldNamefldProductNutritionCarbTotal As String = "fldProductNutritionCarbTotal"
    Public Const FieldTypefldProductNutritionCarbTotal As SqlDbType = SqlDbType.Money

    Public Const FieldNamefldProductNutritionFat As String = "fldProductNutritionFat"
    Public Const FieldTypefldProductNutritionFat As SqlDbType = SqlDbType.Money

    Public Const FieldNamefldProductNutritionFatTotal As String = "fldProductNutritionFatTotal"
    Public Const FieldTypefldProductNutritionFatTotal As SqlDbType = SqlDbType.Money

    Public Const FieldNamefldProductNutritionProtein As String = "fldProductNutritionProtein"
    Public Const FieldTypefldProductNutritionProtein As SqlDbType = SqlDbType.Money

    Public Const FieldNamefldProductNutritionEnergy As String = "fldProductNutritionEnergy"
    Public Const FieldTypefldProductNutritionEnergy As SqlDbType = SqlDbType.Money

    Public Const FieldNamefldProductNutritionSize As String = "fldProductNutritionSize"
    Public Const FieldTypefldProductNutritionSize As SqlDbType = SqlDbType.Money

    Public Const FieldNamefldProductNutritionServes As String = "fldProductNutritionServes"
    Public Const FieldTypefldProductNutritionServes As SqlDbType = SqlDbType.Money

    Public Const FieldNamefldProductCategoryID As String = "fldProductCategoryID"
    ''' <summary>
    ''' BigInt like the MSA grade IDs, so category IDs are Int64 even though fldProductTypeID is
    ''' Int32.
    ''' </summary>
    Public Const FieldTypefldProductCategoryID As SqlDbType = SqlDbType.BigInt

    Public Const FieldNamefldProductCustom1 As String = "fldProductCustom1"
    Public Const FieldTypefldProductCustom1 As SqlDbType = SqlDbType.VarChar

    Public Const FieldNamefldProductCustom2 As String = "fldProductCustom2"
    Public Const FieldTypefldProductCustom2 As SqlDbType = SqlDbType.VarChar

    Public Const FieldNamefldProductCustom3 As String = "fldProductCustom3"
    Public Const FieldTypefldProductCustom3 As SqlDbType = SqlDbType.VarChar

    Public Const FieldNamefldProductCustomText1 As String = "fldProductCustomText1"
    Public Const FieldTypefldProductCustomText1 As SqlDbType = SqlDbType.VarChar

    Public Const FieldNamefldProductCustomText2 As String = "fldProductCustomText2"
    Public Const FieldTypefldProductCustomText2 As SqlDbType = SqlDbType.VarChar

    Public Const FieldNamefldProductRetailReadyPackage As String = "fldProductRetailReadyPackage"
    Public Const FieldTypefldProductRetailReadyPackage As SqlDbType = SqlDbType.VarChar

    Public Const FieldNamefldPriceRetailCost As String = "fldPriceRetailCost"
    ''' <summary>
    ''' The retail cost and the ten retail price columns are all Money. Prices 7 to 10 are declared
    ''' further down after other fields, so the constants do not appear in numeric order, and code
    ''' that loops over them must name each one.
    ''' </summary>
    Public Const FieldTypefldPriceRetailCost As SqlDbType = SqlDbType.Money

    Public Const FieldNamefldPriceRetailPrice1 As String = "fldPriceRetailPrice1"
    Public Const FieldTypefldPriceRetailPrice1 As SqlDbType = SqlDbType.Money

    Public Const FieldNamefldPriceRetailPrice2 As String = "fldPriceRetailPrice2"
    Public Const FieldTypefldPriceRetailPrice2 As SqlDbType = SqlDbType.Money

    Public Const FieldNamefldPriceRetailPrice3 As String = "fldPriceRetailPrice3"
    Public Const FieldTypefldPriceRetailPrice3 As SqlDbType = SqlDbType.Money

    Public Const FieldNamefldPriceRetailPrice4 As String = "fldPriceRetailPrice4"
    Public Const FieldTypefldPriceRetailPrice4 As SqlDbType = SqlDbType.Money

    Public Const FieldNamefldPriceRetailPrice5 As String = "fldPriceRetailPrice5"
    Public Const FieldTypefldPriceRetailPrice5 As SqlDbType = SqlDbType.Money

    Public Const FieldNamefldPriceRetailPrice6 As String = "fldPriceRetailPrice6"
    Public Const FieldTypefldPriceRetailPrice6 As SqlDbType = SqlDbType.Money

    Public Const FieldNamefldProductRetailReadyDescription As String = "fldProductRetailReadyDescription"
    Public Const FieldTypefldProductRetailReadyDescription As SqlDbType = SqlDbType.VarChar

    Public Const FieldNamefldProductPickedTarget As String = "fldProductPickedTarget"
    Public Const FieldTypefldProductPickedTarget As SqlDbType = SqlDbType.Int

    Public Const FieldNamefldProductPickedTargetWeight As String = "fldProductPickedTargetWeight"
    Public Const FieldTypefldProductPickedTargetWeight As SqlDbType = SqlDbType.Money

    Public Const FieldNamefldProductRetailReadyFixWeight As String = "fldProductRetailReadyFixWeight"
    Public Const FieldTypefldProductRetailReadyFixWeight As SqlDbType = SqlDbType.Money

    Public Const FieldNamefldProductPiecesDependent As String = "fldProductPiecesDependent"
    ''' <summary>
    ''' Another Bit flag mapping to Boolean, declared between the price columns and following the
    ''' same pair layout as the rest.
    ''' </summary>
    Public Const FieldTypefldProductPiecesDependent As SqlDbType = SqlDbType.Bit

    Public Const FieldNamefldPriceRetailPrice7 As String = "fldPriceRetailPrice7"
    Public Const FieldTypefldPriceRetailPrice7 As SqlDbType = SqlDbType.Money

    Public Const FieldNamefldPriceRetailPrice8 As String = "fldPriceRetailPrice8"
    Public Const FieldTypefldPriceRetailPrice8 As SqlDbType = SqlDbType.Money

    Public Const FieldNamefldPriceRetailPrice9 As String = "fldPriceRetailPrice9"
    Public Const FieldTypefldPriceRetailPrice9 As SqlDbType = SqlDbType.Money

    Public Const FieldNamefldPriceRetailPrice10 As String = "fldPriceRetailPrice10"
    Public Const FieldTypefldPriceRetailPrice10 As SqlDbType = SqlDbType.Money

    Public Const FieldNamefldProductHideReplenishment As String = "fldProductHideReplenishment"
    ''' <summary>
    ''' Bit flag like fldProductActive, and the same point about NULL applies to it.
    ''' </summary>
    Public Const FieldTypefldProductHideReplenishment As SqlDbType = SqlDbType.Bit

    Public Const FieldNamefldProductWarningDays As String = "fldProductWarningDays"
    Public Const FieldTypefldProductWarningDays As SqlDbType = SqlDbType.Int

    Public Const FieldNamefldMSAShabuShabuGradeID As String = "fldMSAShabuShabuGradeID"
    Public Const FieldTypefldMSAShabuShabuGradeID As SqlDbType = SqlDbType.BigInt

    Public Const FieldNamefldMSAYakinikuGradeID As String = "fldMSAYakinikuGradeID"
    Public Const FieldTypefldMSAYakinikuGradeID As SqlDbType = SqlDbType.BigInt

    Public Const FieldNamefldProductFrozen As String = "fldProductFrozen"
    Public Const FieldTypefldProductFrozen As SqlDbType = SqlDbType.Bit

    Public Const FieldNamefldProductExport As String = "fldProductExport"
    Public Const FieldTypefldProductExport As SqlDbType = SqlDbType.Bit

    Public Const FieldNamefldProductCustom4 As String = "fldProductCustom4"
    Public Const FieldTypefldProductCustom4 As SqlDbType = SqlDbType.VarChar

    Public Const FieldNamefldProductCustom5 As String = "fldProductCustom5"
    Public Const FieldTypefldProductCustom5 As SqlDbType = SqlDbType.VarChar

    Public Const FieldNameProductIsSynch As String = "ProductIsSynch"
    ''' <summary>
    ''' From here on, the column names have no fld prefix, and the strings hold exactly what the
    ''' constant names show. SQL built from these must use the unprefixed names.
    ''' </summary>
    Public Const FieldTypeProductIsSynch As SqlDbType = SqlDbType.Bit

    Public Const FieldNameProductLabel As String = "ProductLabel"
    ''' <summary>
    ''' NVarChar carries Unicode text, so labels keep characters that the VarChar columns above
    ''' could alter on storage.
    ''' </summary>
    Public Const FieldTypeProductLabel As SqlDbType = SqlDbType.NVarChar

    Public Const FieldNameProductPrice2 As String = "ProductPrice2"
    ''' <summary>
    ''' Decimal differs from the Money used for fldProductPrice. A SqlParameter of this type also
    ''' needs Precision and Scale, which these constants do not carry. If those are left unset, they
    ''' are inferred from each value.
    ''' </summary>
    Public Const FieldTypeProductPrice2 As SqlDbType = SqlDbType.Decimal

    Public Const FieldNameProductPosForeColor As String = "ProductPosForeColor"
    ''' <summary>
    ''' Char is fixed-length, so a shorter value is padded with trailing spaces to the column width.
    ''' A colour string read back may need trimming before it is compared with the value that was
    ''' written, and ProductPosBackColor behaves the same way.
    ''' </summary>
    Public Const FieldTypeProductPosForeColor As SqlDbType = SqlDbType.Char

    Public Const FieldNameProductPosBackColor As String = "ProductPosBackColor"
    Public Const FieldTypeProductPosBackColor As SqlDbType = SqlDbType.Char

    Public Const FieldNameProductPosSortOrder As String = "ProductPosSortOrder"
    ''' <summary>
    ''' Int maps to Int32, so sort positions are whole numbers only.
    ''' </summary>
    Public Const FieldTypeProductPosSortOrder As SqlDbType = SqlDbType.Int

    Public Const FieldNameProductMinPrice As String = "ProductMinPrice"
    ''' <summary>
    ''' Decimal like ProductPrice2, with the same need for precision and scale when building a
    ''' parameter. Unlike the Money price columns, it has no fixed four-place scale.
    ''' </summary>
    Public Const FieldTypeProductMinPrice As SqlDbType = SqlDbType.Decimal

#Region "Common Overload"
#End Region

#Region "Normal Functions"
#End Region
End Class
