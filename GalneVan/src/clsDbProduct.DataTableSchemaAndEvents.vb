' Defines the 99-column schema of a typed product DataTable and makes every row it creates,
' removes or reports a clsDrProduct. InitClass builds each DataColumn from a FieldName constant, a
' CLR type and a nullability flag, keeps it in an m_dc field and appends it to Columns, so the
' order of the statements below is the column order. NewRowFromBuilder and GetRowType make the
' base table produce clsDrProduct instances, which lets NewProductRow and the four event overrides
' cast rows with CType without a type failure. Each row-event override runs the base
' implementation first and then raises the matching Product event only when a handler is attached.
Option Strict On
Partial Public NotInheritable Class clsDbProduct
    Partial Public Class clsDtProduct : Inherits System.Data.TypedTableBase(Of clsDrProduct)

        ''' <summary>
        ''' Fills the schema with one fixed sequence: create a column, set AllowDBNull, add it to
        ''' Columns. Because DataColumnCollection.Add rejects a name already in the collection, a
        ''' second run on the same table, or two FieldName constants with equal text, throws a
        ''' DuplicateNameException partway through and leaves the schema half built. Fifteen columns
        ''' are non-null: the four product text and barcode columns, the eight grade-ID Long columns
        ''' and the three Boolean flags Active, EnterPieces and UseExpiry. The remaining 84 accept
        ''' DBNull.
        ''' </summary>
        Private Sub InitClass()
            'columnfldProductCode
            m_dcfldProductCode = New System.Data.DataColumn(FieldNamefldProductCode, GetType(String), Nothing, System.Data.MappingType.Element)
            ' With AllowDBNull False, the table rejects a row whose value here is DBNull when the
            ' row is added or an edit ends, with a NoNullAllowedException. The column's default
            ' value is DBNull, so a caller must set this column before Rows.Add, and the same
            ' holds for every column marked False below.
            m_dcfldProductCode.AllowDBNull = False
            ' Ordinals follow the order of Add calls: this column is index 0 and the barcode
            ' column below is index 1. Any code that reads ItemArray or indexes Columns by number
            ' depends on this order, so inserting or moving a block shifts every later ordinal.
            Me.Columns.Add(m_dcfldProductCode)
            'columnfldProductEANBarcode
            m_dcfldProductEANBarcode = New System.Data.DataColumn(FieldNamefldProductEANBarcode, GetType(Long), Nothing, System.Data.MappingType.Element)
            m_dcfldProductEANBarcode.AllowDBNull = False
            Me.Columns.Add(m_dcfldProductEANBarcode)
            'columnfldProductGeneralStatement
            m_dcfldProductGeneralStatement = New System.Data.DataColumn(FieldNamefldProductGeneralStatement, GetType(String), Nothing, System.Data.MappingType.Element)
            m_dcfldProductGeneralStatement.AllowDBNull = False
            Me.Columns.Add(m_dcfldProductGeneralStatement)
            'columnfldProductDescription
            m_dcfldProductDescription = New System.Data.DataColumn(FieldNamefldProductDescription, GetType(String), Nothing, System.Data.MappingType.Element)
            m_dcfldProductDescription.AllowDBNull = False
            Me.Columns.Add(m_dcfldProductDescription)
            'columnfldProductFixWeight
            m_dcfldProductFixWeight = New System.Data.DataColumn(FieldNamefldProductFixWeight, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcfldProductFixWeight.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductFixWeight)
            'columnfldProductMinWeight
            m_dcfldProductMinWeight = New System.Data.DataColumn(FieldNamefldProductMinWeight, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcfldProductMinWeight.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductMinWeight)
            'columnfldProductMaxWeight
            m_dcfldProductMaxWeight = New System.Data.DataColumn(FieldNamefldProductMaxWeight, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcfldProductMaxWeight.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductMaxWeight)
            'columnfldProductMSAGrade
            m_dcfldProductMSAGrade = New System.Data.DataColumn(FieldNamefldProductMSAGrade, GetType(Int16), Nothing, System.Data.MappingType.Element)
            m_dcfldProductMSAGrade.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductMSAGrade)
            'columnfldProductHungStyle
            m_dcfldProductHungStyle = New System.Data.DataColumn(FieldNamefldProductHungStyle, GetType(String), Nothing, System.Data.MappingType.Element)
            m_dcfldProductHungStyle.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductHungStyle)
            'columnfldMSAGrillGradeID
            m_dcfldMSAGrillGradeID = New System.Data.DataColumn(FieldNamefldMSAGrillGradeID, GetType(Long), Nothing, System.Data.MappingType.Element)
            m_dcfldMSAGrillGradeID.AllowDBNull = False
            Me.Columns.Add(m_dcfldMSAGrillGradeID)
            'columnfldMSACornGradeID
            m_dcfldMSACornGradeID = New System.Data.DataColumn(FieldNamefldMSACornGradeID, GetType(Long), Nothing, System.Data.MappingType.Element)
            m_dcfldMSACornGradeID.AllowDBNull = False
            Me.Columns.Add(m_dcfldMSACornGradeID)
            'columnfldMSARoastGradeID
            m_dcfldMSARoastGradeID = New System.Data.DataColumn(FieldNamefldMSARoastGradeID, GetType(Long), Nothing, System.Data.MappingType.Element)
            m_dcfldMSARoastGradeID.AllowDBNull = False
            Me.Columns.Add(m_dcfldMSARoastGradeID)
            'columnfldMSAStirFryGradeID
            m_dcfldMSAStirFryGradeID = New System.Data.DataColumn(FieldNamefldMSAStirFryGradeID, GetType(Long), Nothing, System.Data.MappingType.Element)
            m_dcfldMSAStirFryGradeID.AllowDBNull = False
            Me.Columns.Add(m_dcfldMSAStirFryGradeID)
            'columnfldMSASlowCookGradeID
            m_dcfldMSASlowCookGradeID = New System.Data.DataColumn(FieldNamefldMSASlowCookGradeID, GetType(Long), Nothing, System.Data.MappingType.Element)
            m_dcfldMSASlowCookGradeID.AllowDBNull = False
            Me.Columns.Add(m_dcfldMSASlowCookGradeID)
            'columnfldMSAThinSliceGradeID
            m_dcfldMSAThinSliceGradeID = New System.Data.DataColumn(FieldNamefldMSAThinSliceGradeID, GetType(Long), Nothing, System.Data.MappingType.Element)
            m_dcfldMSAThinSliceGradeID.AllowDBNull = False
            Me.Columns.Add(m_dcfldMSAThinSliceGradeID)
            'columnfldProductActive
            m_dcfldProductActive = New System.Data.DataColumn(FieldNamefldProductActive, GetType(Boolean), Nothing, System.Data.MappingType.Element)
            m_dcfldProductActive.AllowDBNull = False
            Me.Columns.Add(m_dcfldProductActive)
            'columnfldProductEnterPieces
            m_dcfldProductEnterPieces = New System.Data.DataColumn(FieldNamefldProductEnterPieces, GetType(Boolean), Nothing, System.Data.MappingType.Element)
            m_dcfldProductEnterPieces.AllowDBNull = False
            Me.Columns.Add(m_dcfldProductEnterPieces)
            'columnfldProductPrice
            m_dcfldProductPrice = New System.Data.DataColumn(FieldNamefldProductPrice, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcfldProductPrice.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductPrice)
            'columnfldProductUseExpiry
            m_dcfldProductUseExpiry = New System.Data.DataColumn(FieldNamefldProductUseExpiry, GetType(Boolean), Nothing, System.Data.MappingType.Element)
            m_dcfldProductUseExpiry.AllowDBNull = False
            Me.Columns.Add(m_dcfldProductUseExpiry)
            'columnfldProductTareWeight
            m_dcfldProductTareWeight = New System.Data.DataColumn(FieldNamefldProductTareWeight, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcfldProductTareWeight.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductTareWeight)
            'columnfldProductTypeID
            m_dcfldProductTypeID = New System.Data.DataColumn(FieldNamefldProductTypeID, GetType(Int32), Nothing, System.Data.MappingType.Element)
            m_dcfldProductTypeID.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductTypeID)
            'columnfldProductTax
            m_dcfldProductTax = New System.Data.DataColumn(FieldNamefldProductTax, GetType(Boolean), Nothing, System.Data.MappingType.Element)
            m_dcfldProductTax.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductTax)
            'columnfldProductWeightBase
            m_dcfldProductWeightBase = New System.Data.DataColumn(FieldNamefldProductWeightBase, GetType(Boolean), Nothing, System.Data.MappingType.Element)
            m_dcfldProductWeightBase.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductWeightBase)
            'columnfldSpecieCode
            m_dcfldSpecieCode = New System.Data.DataColumn(FieldNamefldSpecieCode, GetType(Int16), Nothing, System.Data.MappingType.Element)
            m_dcfldSpecieCode.AllowDBNull = True
            Me.Columns.Add(m_dcfldSpecieCode)
            'columnfldProductPackage
            m_dcfldProductPackage = New System.Data.DataColumn(FieldNamefldProductPackage, GetType(String), Nothing, System.Data.MappingType.Element)
            m_dcfldProductPackage.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductPackage)
            'columnfldProductGrade
            m_dcfldProductGrade = New System.Data.DataColumn(FieldNamefldProductGrade, GetType(String), Nothing, System.Data.MappingType.Element)
            m_dcfldProductGrade.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductGrade)
            'columnfldProductAccountingCode
            m_dcfldProductAccountingCode = New System.Data.DataColumn(FieldNamefldProductAccountingCode, GetType(String), Nothing, System.Data.MappingType.Element)
            m_dcfldProductAccountingCode.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductAccountingCode)
            'columnfldProductMinLevel
            m_dcfldProductMinLevel = New System.Data.DataColumn(FieldNamefldProductMinLevel, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcfldProductMinLevel.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductMinLevel)
            'columnfldProductValue
            m_dcfldProductValue = New System.Data.DataColumn(FieldNamefldProductValue, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcfldProductValue.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductValue)
            'columnfldProductLevel
            m_dcfldProductLevel = New System.Data.DataColumn(FieldNamefldProductLevel, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcfldProductLevel.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductLevel)
            'columnfldProductPieces
            m_dcfldProductPieces = New System.Data.DataColumn(FieldNamefldProductPieces, GetType(Int32), Nothing, System.Data.MappingType.Element)
            m_dcfldProductPieces.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductPieces)
            'columnfldProductMinLevel2
            m_dcfldProductMinLevel2 = New System.Data.DataColumn(FieldNamefldProductMinLevel2, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcfldProductMinLevel2.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductMinLevel2)
            'columnfldProductMaxLevel
            m_dcfldProductMaxLevel = New System.Data.DataColumn(FieldNamefldProductMaxLevel, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcfldProductMaxLevel.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductMaxLevel)
            'columnfldProductLevelDays
            m_dcfldProductLevelDays = New System.Data.DataColumn(FieldNamefldProductLevelDays, GetType(String), Nothing, System.Data.MappingType.Element)
            m_dcfldProductLevelDays.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductLevelDays)
            'columnfldProductLevelDays2
            m_dcfldProductLevelDays2 = New System.Data.DataColumn(FieldNamefldProductLevelDays2, GetType(String), Nothing, System.Data.MappingType.Element)
            m_dcfldProductLevelDays2.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductLevelDays2)
            'columnfldProductLastPrint
            m_dcfldProductLastPrint = New System.Data.DataColumn(FieldNamefldProductLastPrint, GetType(Date), Nothing, System.Data.MappingType.Element)
            m_dcfldProductLastPrint.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductLastPrint)
            'columnfldProductTriger
            m_dcfldProductTriger = New System.Data.DataColumn(FieldNamefldProductTriger, GetType(Boolean), Nothing, System.Data.MappingType.Element)
            m_dcfldProductTriger.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductTriger)
            'columnfldProductLastWarning
            m_dcfldProductLastWarning = New System.Data.DataColumn(FieldNamefldProductLastWarning, GetType(Date), Nothing, System.Data.MappingType.Element)
            m_dcfldProductLastWarning.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductLastWarning)
            'columnfldProductMaxLevel2
            m_dcfldProductMaxLevel2 = New System.Data.DataColumn(FieldNamefldProductMaxLevel2, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcfldProductMaxLevel2.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductMaxLevel2)
            'columnfldProductLevelWeight
            m_dcfldProductLevelWeight = New System.Data.DataColumn(FieldNamefldProductLevelWeight, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcfldProductLevelWeight.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductLevelWeight)
            'columnfldProductCounter
            m_dcfldProductCounter = New System.Data.DataColumn(FieldNamefldProductCounter, GetType(Boolean), Nothing, System.Data.MappingType.Element)
            m_dcfldProductCounter.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductCounter)
            'columnfldProductShelfSize
            m_dcfldProductShelfSize = New System.Data.DataColumn(FieldNamefldProductShelfSize, GetType(Int32), Nothing, System.Data.MappingType.Element)
            m_dcfldProductShelfSize.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductShelfSize)
            'columnfldProductPicked
            m_dcfldProductPicked = New System.Data.DataColumn(FieldNamefldProductPicked, GetType(Int32), Nothing, System.Data.MappingType.Element)
            m_dcfldProductPicked.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductPicked)
            'columnfldProductLocationID
            m_dcfldProductLocationID = New System.Data.DataColumn(FieldNamefldProductLocationID, GetType(Int64), Nothing, System.Data.MappingType.Element)
            m_dcfldProductLocationID.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductLocationID)
            'columnfldProductCustCode
            m_dcfldProductCustCode = New System.Data.DataColumn(FieldNamefldProductCustCode, GetType(String), Nothing, System.Data.MappingType.Element)
            m_dcfldProductCustCode.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductCustCode)
            'columnfldProductNonInventory
            m_dcfldProductNonInventory = New System.Data.DataColumn(FieldNamefldProductNonInventory, GetType(Boolean), Nothing, System.Data.MappingType.Element)
            m_dcfldProductNonInventory.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductNonInventory)
            'columnfldProductPackets
            m_dcfldProductPackets = New System.Data.DataColumn(FieldNamefldProductPackets, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcfldProductPackets.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductPackets)
            'columnfldProductPacked
            m_dcfldProductPacked = New System.Data.DataColumn(FieldNamefldProductPacked, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcfldProductPacked.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductPacked)
            'columnfldProductPackedWeight
            m_dcfldProductPackedWeight = New System.Data.DataColumn(FieldNamefldProductPackedWeight, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcfldProductPackedWeight.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductPackedWeight)
            'columnfldProductNutritionAllergens
            m_dcfldProductNutritionAllergens = New System.Data.DataColumn(FieldNamefldProductNutritionAllergens, GetType(String), Nothing, System.Data.MappingType.Element)
            m_dcfldProductNutritionAllergens.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductNutritionAllergens)
            'columnfldProductNutritionIngredients
            m_dcfldProductNutritionIngredients = New System.Data.DataColumn(FieldNamefldProductNutritionIngredients, GetType(String), Nothing, System.Data.MappingType.Element)
            m_dcfldProductNutritionIngredients.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductNutritionIngredients)
            'columnfldProductNutritionPotassium
            m_dcfldProductNutritionPotassium = New System.Data.DataColumn(FieldNamefldProductNutritionPotassium, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcfldProductNutritionPotassium.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductNutritionPotassium)
            'columnfldProductNutritionSodium
            m_dcfldProductNutritionSodium = New System.Data.DataColumn(FieldNamefldProductNutritionSodium, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcfldProductNutritionSodium.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductNutritionSodium)
            'columnfldProductNutritionSugars
            m_dcfldProductNutritionSugars = New System.Data.DataColumn(FieldNamefldProductNutritionSugars, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcfldProductNutritionSugars.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductNutritionSugars)
            'columnfldProductNutritionCarbTotal
            m_dcfldProductNutritionCarbTotal = New System.Data.DataColumn(FieldNamefldProductNutritionCarbTotal, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcfldProductNutritionCarbTotal.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductNutritionCarbTotal)
            'columnfldProductNutritionFat
            m_dcfldProductNutritionFat = New System.Data.DataColumn(FieldNamefldProductNutritionFat, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcfldProductNutritionFat.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductNutritionFat)
            'columnfldProductNutritionFatTotal
            m_dcfldProductNutritionFatTotal = New System.Data.DataColumn(FieldNamefldProductNutritionFatTotal, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcfldProductNutritionFatTotal.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductNutritionFatTotal)
            'columnfldProductNutritionProtein
            m_dcfldProductNutritionProtein = New System.Data.DataColumn(FieldNamefldProductNutritionProtein, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcfldProductNutritionProtein.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductNutritionProtein)
            'columnfldProductNutritionEnergy
            m_dcfldProductNutritionEnergy = New System.Data.DataColumn(FieldNamefldProductNutritionEnergy, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcfldProductNutritionEnergy.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductNutritionEnergy)
            'columnfldProductNutritionSize
            m_dcfldProductNutritionSize = New System.Data.DataColumn(FieldNamefldProductNutritionSize, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcfldProductNutritionSize.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductNutritionSize)
            'columnfldProductNutritionServes
            m_dcfldProductNutritionServes = New System.Data.DataColumn(FieldNamefldProductNutritionServes, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcfldProductNutritionServes.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductNutritionServes)
            'columnfldProductCategoryID
            m_dcfldProductCategoryID = New System.Data.DataColumn(FieldNamefldProductCategoryID, GetType(Int64), Nothing, System.Data.MappingType.Element)
            m_dcfldProductCategoryID.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductCategoryID)
            'columnfldProductCustom1
            m_dcfldProductCustom1 = New System.Data.DataColumn(FieldNamefldProductCustom1, GetType(String), Nothing, System.Data.MappingType.Element)
            m_dcfldProductCustom1.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductCustom1)
            'columnfldProductCustom2
            m_dcfldProductCustom2 = New System.Data.DataColumn(FieldNamefldProductCustom2, GetType(String), Nothing, System.Data.MappingType.Element)
            m_dcfldProductCustom2.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductCustom2)
            'columnfldProductCustom3
            m_dcfldProductCustom3 = New System.Data.DataColumn(FieldNamefldProductCustom3, GetType(String), Nothing, System.Data.MappingType.Element)
            m_dcfldProductCustom3.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductCustom3)
            'columnfldProductCustomText1
            m_dcfldProductCustomText1 = New System.Data.DataColumn(FieldNamefldProductCustomText1, GetType(String), Nothing, System.Data.MappingType.Element)
            m_dcfldProductCustomText1.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductCustomText1)
            'columnfldProductCustomText2
            m_dcfldProductCustomText2 = New System.Data.DataColumn(FieldNamefldProductCustomText2, GetType(String), Nothing, System.Data.MappingType.Element)
            m_dcfldProductCustomText2.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductCustomText2)
            'columnfldProductRetailReadyPackage
            m_dcfldProductRetailReadyPackage = New System.Data.DataColumn(FieldNamefldProductRetailReadyPackage, GetType(String), Nothing, System.Data.MappingType.Element)
            m_dcfldProductRetailReadyPackage.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductRetailReadyPackage)
            'columnfldPriceRetailCost
            m_dcfldPriceRetailCost = New System.Data.DataColumn(FieldNamefldPriceRetailCost, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcfldPriceRetailCost.AllowDBNull = True
            Me.Columns.Add(m_dcfldPriceRetailCost)
            'columnfldPriceRetailPrice1
            m_dcfldPriceRetailPrice1 = New System.Data.DataColumn(FieldNamefldPriceRetailPrice1, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcfldPriceRetailPrice1.AllowDBNull = True
            Me.Columns.Add(m_dcfldPriceRetailPrice1)
            'columnfldPriceRetailPrice2
            m_dcfldPriceRetailPrice2 = New System.Data.DataColumn(FieldNamefldPriceRetailPrice2, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcfldPriceRetailPrice2.AllowDBNull = True
            Me.Columns.Add(m_dcfldPriceRetailPrice2)
            'columnfldPriceRetailPrice3
            m_dcfldPriceRetailPrice3 = New System.Data.DataColumn(FieldNamefldPriceRetailPrice3, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcfldPriceRetailPrice3.AllowDBNull = True
            Me.Columns.Add(m_dcfldPriceRetailPrice3)
            'columnfldPriceRetailPrice4
            m_dcfldPriceRetailPrice4 = New System.Data.DataColumn(FieldNamefldPriceRetailPrice4, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcfldPriceRetailPrice4.AllowDBNull = True
            Me.Columns.Add(m_dcfldPriceRetailPrice4)
            'columnfldPriceRetailPrice5
            m_dcfldPriceRetailPrice5 = New System.Data.DataColumn(FieldNamefldPriceRetailPrice5, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcfldPriceRetailPrice5.AllowDBNull = True
            Me.Columns.Add(m_dcfldPriceRetailPrice5)
            'columnfldPriceRetailPrice6
            m_dcfldPriceRetailPrice6 = New System.Data.DataColumn(FieldNamefldPriceRetailPrice6, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcfldPriceRetailPrice6.AllowDBNull = True
            Me.Columns.Add(m_dcfldPriceRetailPrice6)
            'columnfldProductRetailReadyDescription
            m_dcfldProductRetailReadyDescription = New System.Data.DataColumn(FieldNamefldProductRetailReadyDescription, GetType(String), Nothing, System.Data.MappingType.Element)
            m_dcfldProductRetailReadyDescription.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductRetailReadyDescription)
            'columnfldProductPickedTarget
            m_dcfldProductPickedTarget = New System.Data.DataColumn(FieldNamefldProductPickedTarget, GetType(Int32), Nothing, System.Data.MappingType.Element)
            m_dcfldProductPickedTarget.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductPickedTarget)
            'columnfldProductPickedTargetWeight
            m_dcfldProductPickedTargetWeight = New System.Data.DataColumn(FieldNamefldProductPickedTargetWeight, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcfldProductPickedTargetWeight.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductPickedTargetWeight)
            'columnfldProductRetailReadyFixWeight
            m_dcfldProductRetailReadyFixWeight = New System.Data.DataColumn(FieldNamefldProductRetailReadyFixWeight, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcfldProductRetailReadyFixWeight.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductRetailReadyFixWeight)
            'columnfldProductPiecesDependent
            m_dcfldProductPiecesDependent = New System.Data.DataColumn(FieldNamefldProductPiecesDependent, GetType(Boolean), Nothing, System.Data.MappingType.Element)
            m_dcfldProductPiecesDependent.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductPiecesDependent)
            'columnfldPriceRetailPrice7
            m_dcfldPriceRetailPrice7 = New System.Data.DataColumn(FieldNamefldPriceRetailPrice7, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcfldPriceRetailPrice7.AllowDBNull = True
            Me.Columns.Add(m_dcfldPriceRetailPrice7)
            'columnfldPriceRetailPrice8
            m_dcfldPriceRetailPrice8 = New System.Data.DataColumn(FieldNamefldPriceRetailPrice8, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcfldPriceRetailPrice8.AllowDBNull = True
            Me.Columns.Add(m_dcfldPriceRetailPrice8)
            'columnfldPriceRetailPrice9
            m_dcfldPriceRetailPrice9 = New System.Data.DataColumn(FieldNamefldPriceRetailPrice9, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcfldPriceRetailPrice9.AllowDBNull = True
            Me.Columns.Add(m_dcfldPriceRetailPrice9)
            'columnfldPriceRetailPrice10
            m_dcfldPriceRetailPrice10 = New System.Data.DataColumn(FieldNamefldPriceRetailPrice10, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcfldPriceRetailPrice10.AllowDBNull = True
            Me.Columns.Add(m_dcfldPriceRetailPrice10)
            'columnfldProductHideReplenishment
            m_dcfldProductHideReplenishment = New System.Data.DataColumn(FieldNamefldProductHideReplenishment, GetType(Boolean), Nothing, System.Data.MappingType.Element)
            m_dcfldProductHideReplenishment.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductHideReplenishment)
            'columnfldProductWarningDays
            m_dcfldProductWarningDays = New System.Data.DataColumn(FieldNamefldProductWarningDays, GetType(Int32), Nothing, System.Data.MappingType.Element)
            m_dcfldProductWarningDays.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductWarningDays)
            'columnfldMSAShabuShabuGradeID
            m_dcfldMSAShabuShabuGradeID = New System.Data.DataColumn(FieldNamefldMSAShabuShabuGradeID, GetType(Long), Nothing, System.Data.MappingType.Element)
            m_dcfldMSAShabuShabuGradeID.AllowDBNull = False
            Me.Columns.Add(m_dcfldMSAShabuShabuGradeID)
            'columnfldMSAYakinikuGradeID
            m_dcfldMSAYakinikuGradeID = New System.Data.DataColumn(FieldNamefldMSAYakinikuGradeID, GetType(Long), Nothing, System.Data.MappingType.Element)
            m_dcfldMSAYakinikuGradeID.AllowDBNull = False
            Me.Columns.Add(m_dcfldMSAYakinikuGradeID)
            'columnfldProductFrozen
            m_dcfldProductFrozen = New System.Data.DataColumn(FieldNamefldProductFrozen, GetType(Boolean), Nothing, System.Data.MappingType.Element)
            m_dcfldProductFrozen.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductFrozen)
            'columnfldProductExport
            m_dcfldProductExport = New System.Data.DataColumn(FieldNamefldProductExport, GetType(Boolean), Nothing, System.Data.MappingType.Element)
            m_dcfldProductExport.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductExport)
            'columnfldProductCustom4
            m_dcfldProductCustom4 = New System.Data.DataColumn(FieldNamefldProductCustom4, GetType(String), Nothing, System.Data.MappingType.Element)
            m_dcfldProductCustom4.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductCustom4)
            'columnfldProductCustom5
            m_dcfldProductCustom5 = New System.Data.DataColumn(FieldNamefldProductCustom5, GetType(String), Nothing, System.Data.MappingType.Element)
            m_dcfldProductCustom5.AllowDBNull = True
            Me.Columns.Add(m_dcfldProductCustom5)
            'columnProductIsSynch
            m_dcProductIsSynch = New System.Data.DataColumn(FieldNameProductIsSynch, GetType(Boolean), Nothing, System.Data.MappingType.Element)
            m_dcProductIsSynch.AllowDBNull = True
            Me.Columns.Add(m_dcProductIsSynch)
            'columnProductLabel
            m_dcProductLabel = New System.Data.DataColumn(FieldNameProductLabel, GetType(String), Nothing, System.Data.MappingType.Element)
            m_dcProductLabel.AllowDBNull = True
            Me.Columns.Add(m_dcProductLabel)
            'columnProductPrice2
            m_dcProductPrice2 = New System.Data.DataColumn(FieldNameProductPrice2, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcProductPrice2.AllowDBNull = True
            Me.Columns.Add(m_dcProductPrice2)
            'columnProductPosForeColor
            m_dcProductPosForeColor = New System.Data.DataColumn(FieldNameProductPosForeColor, GetType(String), Nothing, System.Data.MappingType.Element)
            m_dcProductPosForeColor.AllowDBNull = True
            Me.Columns.Add(m_dcProductPosForeColor)
            'columnProductPosBackColor
            m_dcProductPosBackColor = New System.Data.DataColumn(FieldNameProductPosBackColor, GetType(String), Nothing, System.Data.MappingType.Element)
            m_dcProductPosBackColor.AllowDBNull = True
            Me.Columns.Add(m_dcProductPosBackColor)
            'columnProductPosSortOrder
            m_dcProductPosSortOrder = New System.Data.DataColumn(FieldNameProductPosSortOrder, GetType(Integer), Nothing, System.Data.MappingType.Element)
            m_dcProductPosSortOrder.AllowDBNull = True
            Me.Columns.Add(m_dcProductPosSortOrder)
            'columnProductMinPrice
            m_dcProductMinPrice = New System.Data.DataColumn(FieldNameProductMinPrice, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcProductMinPrice.AllowDBNull = True
            Me.Columns.Add(m_dcProductMinPrice)
        End Sub

        ''' <summary>
        ''' NewRow goes through NewRowFromBuilder, so the CType to clsDrProduct succeeds. The
        ''' returned row is detached and carries default values, so every non-null column must be
        ''' set before it is passed to Rows.Add.
        ''' </summary>
        Public Function NewProductRow() As clsDrProduct
            Return CType(Me.NewRow, clsDrProduct)
        End Function

        ''' <summary>
        ''' The base table calls this for every row it creates, whether through NewRow, loading or
        ''' import. That is the point where each row becomes a clsDrProduct, and the casts in
        ''' NewProductRow and the event overrides rely on it.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As System.Data.DataRowBuilder) As System.Data.DataRow
            Return New clsDrProduct(builder)
        End Function

        ''' <summary>
        ''' This reports the row class to the base table for its own typed row handling. It must
        ''' name the same type that NewRowFromBuilder constructs.
        ''' </summary>
        Protected Overrides Function GetRowType() As System.Type
            Return GetType(clsDrProduct)
        End Function

        ''' <summary>
        ''' Reports a finished change, where e.Action is a value such as Add, Change, Commit or
        ''' Rollback.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As System.Data.DataRowChangeEventArgs)
            ' Calling the base first raises the untyped RowChanged event. Handlers of that event
            ' run before the typed ProductRowChanged handlers.
            MyBase.OnRowChanged(e)
            ' ProductRowChangedEvent is the delegate field behind the ProductRowChanged event.
            ' RaiseEvent would already do nothing with no handlers, so this test only skips
            ' building the event-args object.
            If (Not (ProductRowChangedEvent) Is Nothing) Then
                ' The row is cast back to the typed row and passed on with the unchanged action.
                RaiseEvent ProductRowChanged(Me, New clsDtProductRowChangeEventArgs(CType(e.Row, clsDrProduct), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Runs before a change is committed to the row. An exception thrown by a typed or untyped
        ''' handler propagates out of the edit that triggered it.
        ''' </summary>
        Protected Overrides Sub OnRowChanging(ByVal e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            ' The test only skips creating the event-args object when no handler is attached.
            If (Not (ProductRowChangingEvent) Is Nothing) Then
                RaiseEvent ProductRowChanging(Me, New clsDtProductRowChangeEventArgs(CType(e.Row, clsDrProduct), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Once this fires, the row is in the Deleted state. Reading its current values throws
        ''' DeletedRowInaccessibleException, so handlers have to read DataRowVersion.Original
        ''' instead.
        ''' </summary>
        Protected Overrides Sub OnRowDeleted(ByVal e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (ProductRowDeletedEvent) Is Nothing) Then
                RaiseEvent ProductRowDeleted(Me, New clsDtProductRowChangeEventArgs(CType(e.Row, clsDrProduct), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Fires while the row is still readable, which is the last point at which handlers can
        ''' inspect its current values. The base call raises the untyped RowDeleting event first.
        ''' </summary>
        Protected Overrides Sub OnRowDeleting(ByVal e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (ProductRowDeletingEvent) Is Nothing) Then
                RaiseEvent ProductRowDeleting(Me, New clsDtProductRowChangeEventArgs(CType(e.Row, clsDrProduct), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' DataRowCollection.Remove deletes the row and accepts that change at once, so the row
        ''' leaves the table with no Deleted state left to pass to a data adapter, unlike calling
        ''' Delete on the row. The deleting and deleted overrides above still fire, and a row that
        ''' does not belong to this table is rejected with an exception.
        ''' </summary>
        Public Sub RemoveProductRow(ByVal row As clsDrProduct)
            Me.Rows.Remove(row)
        End Sub

        ''' <summary>
        ''' This is the signature shared by the four Product row events raised above. Handlers
        ''' receive the table as sender and the typed row with its DataRowAction in
        ''' clsDtProductRowChangeEventArgs.
        ''' </summary>
        Public Delegate Sub ProductRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtProductRowChangeEventArgs)

    End Class
End Class
