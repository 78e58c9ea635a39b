' Builds the column schema of the typed product table and wires up its row creation and change
' notifications. InitClass creates 99 columns in a fixed order, setting each one's CLR type and
' whether it accepts DBNull, and keeps a reference to each in an m_dc field. Rows are created by
' NewPRODUCTRow, which goes through the base NewRow into NewRowFromBuilder, so every row the table
' makes is a clsDrPRODUCT. Each of the three overridden row events first runs the base DataTable
' notification and then raises a typed event with the row already cast to clsDrPRODUCT.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPRODUCT


    Partial Public Class clsDtPRODUCT
        Inherits Global.System.Data.TypedTableBase(Of clsDrPRODUCT)

        ''' <summary>
        ''' Defines the whole schema. Each block creates a DataColumn named by a clsDbPRODUCT
        ''' constant, sets its type and nullability, and appends it to Columns. Because Add appends,
        ''' a column's ordinal is its position here: fldProductCode is 0, fldMSAGrillGradeID is 9
        ''' and ProductPosSortOrder is 98. Inserting a block in the middle shifts every later
        ''' ordinal. If two constants hold the same text, Add throws DuplicateNameException and the
        ''' method stops partway. No DefaultValue is set, so every column of a new row starts as
        ''' DBNull. The attribute makes the debugger step over this method when only user code is
        ''' shown.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Private Sub InitClass()
            ' Product code is text and one of the 14 columns here that refuse DBNull. With no
            ' default given, a row from NewPRODUCTRow must have it set before the row is added to
            ' the table, or the add fails with NoNullAllowedException.
            m_dcfldProductCode = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductCode, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductCode.AllowDBNull = False
            MyBase.Columns.Add(m_dcfldProductCode)
            ' The barcode is required and stored as a 64-bit integer rather than text. A code with
            ' leading zeros therefore keeps only its numeric value (0123 is held as 123), and a
            ' value beyond Long's range cannot be assigned.
            m_dcfldProductEANBarcode = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductEANBarcode, GetType(Long), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductEANBarcode.AllowDBNull = False
            MyBase.Columns.Add(m_dcfldProductEANBarcode)
            ' The general statement and the description are both required strings. An empty string
            ' satisfies the non-null rule; DBNull does not.
            m_dcfldProductGeneralStatement = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductGeneralStatement, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductGeneralStatement.AllowDBNull = False
            MyBase.Columns.Add(m_dcfldProductGeneralStatement)
            m_dcfldProductDescription = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductDescription, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductDescription.AllowDBNull = False
            MyBase.Columns.Add(m_dcfldProductDescription)
            ' The fix, minimum and maximum weights are nullable Decimals, so a product may have
            ' any or none of them. DBNull is distinct from a weight of 0, and readers have to test
            ' for it separately.
            m_dcfldProductFixWeight = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductFixWeight, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductFixWeight.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductFixWeight)
            m_dcfldProductMinWeight = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductMinWeight, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductMinWeight.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductMinWeight)
            m_dcfldProductMaxWeight = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductMaxWeight, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductMaxWeight.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductMaxWeight)
            ' A Short column holds -32768 to 32767, so assigning a value such as 40000 fails
            ' conversion instead of being stored.
            m_dcfldProductMSAGrade = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductMSAGrade, GetType(Short), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductMSAGrade.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductMSAGrade)
            m_dcfldProductHungStyle = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductHungStyle, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductHungStyle.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductHungStyle)
            ' The grill, corn, roast, stir-fry, slow-cook and thin-slice grade IDs sit at ordinals
            ' 9 to 14. Together with the shabu-shabu and yakiniku IDs further down, they are the
            ' only non-null Long columns besides the barcode. Each of these eight must therefore
            ' be filled on every new row.
            m_dcfldMSAGrillGradeID = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldMSAGrillGradeID, GetType(Long), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldMSAGrillGradeID.AllowDBNull = False
            MyBase.Columns.Add(m_dcfldMSAGrillGradeID)
            m_dcfldMSACornGradeID = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldMSACornGradeID, GetType(Long), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldMSACornGradeID.AllowDBNull = False
            MyBase.Columns.Add(m_dcfldMSACornGradeID)
            m_dcfldMSARoastGradeID = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldMSARoastGradeID, GetType(Long), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldMSARoastGradeID.AllowDBNull = False
            MyBase.Columns.Add(m_dcfldMSARoastGradeID)
            m_dcfldMSAStirFryGradeID = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldMSAStirFryGradeID, GetType(Long), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldMSAStirFryGradeID.AllowDBNull = False
            MyBase.Columns.Add(m_dcfldMSAStirFryGradeID)
            m_dcfldMSASlowCookGradeID = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldMSASlowCookGradeID, GetType(Long), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldMSASlowCookGradeID.AllowDBNull = False
            MyBase.Columns.Add(m_dcfldMSASlowCookGradeID)
            m_dcfldMSAThinSliceGradeID = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldMSAThinSliceGradeID, GetType(Long), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldMSAThinSliceGradeID.AllowDBNull = False
            MyBase.Columns.Add(m_dcfldMSAThinSliceGradeID)
            ' A nullable Boolean has three states: True, False and DBNull. A DataView RowFilter
            ' that compares this column to True or to False matches neither, so a row never given
            ' a value drops out of both filters.
            m_dcfldProductActive = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductActive, GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductActive.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductActive)
            ' Unlike Active just above, enter-pieces and use-expiry (three columns down) are
            ' required Booleans. Each new row needs an explicit True or False for both.
            m_dcfldProductEnterPieces = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductEnterPieces, GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductEnterPieces.AllowDBNull = False
            MyBase.Columns.Add(m_dcfldProductEnterPieces)
            ' Price is a nullable Decimal, so an unset price stays DBNull rather than becoming 0.
            m_dcfldProductPrice = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductPrice, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductPrice.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductPrice)
            m_dcfldProductUseExpiry = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductUseExpiry, GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductUseExpiry.AllowDBNull = False
            MyBase.Columns.Add(m_dcfldProductUseExpiry)
            m_dcfldProductTareWeight = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductTareWeight, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductTareWeight.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductTareWeight)
            ' Type ID is a nullable 32-bit Integer, while the grade, location and category IDs are
            ' Long. Copying a Long value into this column fails above 2147483647.
            m_dcfldProductTypeID = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductTypeID, GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductTypeID.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductTypeID)
            m_dcfldProductTax = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductTax, GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductTax.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductTax)
            m_dcfldProductWeightBase = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductWeightBase, GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductWeightBase.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductWeightBase)
            ' Specie code is a nullable Short, with the same -32768 to 32767 range as the grade
            ' column above.
            m_dcfldSpecieCode = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldSpecieCode, GetType(Short), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldSpecieCode.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldSpecieCode)
            m_dcfldProductPackage = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductPackage, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductPackage.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductPackage)
            m_dcfldProductGrade = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductGrade, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductGrade.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductGrade)
            m_dcfldProductAccountingCode = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductAccountingCode, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductAccountingCode.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductAccountingCode)
            m_dcfldProductMinLevel = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductMinLevel, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductMinLevel.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductMinLevel)
            m_dcfldProductValue = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductValue, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductValue.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductValue)
            m_dcfldProductLevel = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductLevel, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductLevel.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductLevel)
            ' Pieces is a nullable Integer count, while the level and level-weight columns around
            ' it are Decimals and can hold fractions.
            m_dcfldProductPieces = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductPieces, GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductPieces.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductPieces)
            m_dcfldProductLevelWeight = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductLevelWeight, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductLevelWeight.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductLevelWeight)
            m_dcfldProductMaxLevel2 = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductMaxLevel2, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductMaxLevel2.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductMaxLevel2)
            ' GetType(Date) is System.DateTime. The last-warning and last-print columns are
            ' nullable, so a row holds DBNull here, not DateTime.MinValue, until a time is set.
            m_dcfldProductLastWarning = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductLastWarning, GetType(Date), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductLastWarning.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductLastWarning)
            m_dcfldProductTriger = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductTriger, GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductTriger.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductTriger)
            m_dcfldProductNonInventory = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductNonInventory, GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductNonInventory.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductNonInventory)
            m_dcfldProductLastPrint = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductLastPrint, GetType(Date), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductLastPrint.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductLastPrint)
            ' Both level-days columns are strings, not numbers. Sorting a DataView on them orders
            ' text, so "10" comes before "9", and any arithmetic needs a parse first, which fails
            ' on non-numeric text.
            m_dcfldProductLevelDays2 = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductLevelDays2, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductLevelDays2.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductLevelDays2)
            m_dcfldProductLevelDays = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductLevelDays, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductLevelDays.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductLevelDays)
            m_dcfldProductMaxLevel = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductMaxLevel, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductMaxLevel.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductMaxLevel)
            m_dcfldProductMinLevel2 = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductMinLevel2, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductMinLevel2.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductMinLevel2)
            m_dcfldProductCounter = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductCounter, GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductCounter.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductCounter)
            ' Shelf size and picked are nullable Integers, so fractional values cannot be stored
            ' in them, unlike the Decimal level columns.
            m_dcfldProductShelfSize = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductShelfSize, GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductShelfSize.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductShelfSize)
            m_dcfldProductPicked = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductPicked, GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductPicked.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductPicked)
            ' Location ID and, further down, category ID are nullable Longs, unlike the required
            ' grade IDs, so a product may have neither.
            m_dcfldProductLocationID = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductLocationID, GetType(Long), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductLocationID.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductLocationID)
            m_dcfldProductCustCode = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductCustCode, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductCustCode.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductCustCode)
            m_dcfldProductPackets = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductPackets, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductPackets.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductPackets)
            m_dcfldProductPacked = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductPacked, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductPacked.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductPacked)
            ' Allergens and ingredients are free text. The nutrient amounts that follow are
            ' nullable Decimals, so an unknown amount stays DBNull instead of reading as 0.
            m_dcfldProductNutritionAllergens = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductNutritionAllergens, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductNutritionAllergens.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductNutritionAllergens)
            m_dcfldProductNutritionIngredients = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductNutritionIngredients, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductNutritionIngredients.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductNutritionIngredients)
            m_dcfldProductNutritionPotassium = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductNutritionPotassium, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductNutritionPotassium.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductNutritionPotassium)
            m_dcfldProductNutritionSodium = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductNutritionSodium, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductNutritionSodium.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductNutritionSodium)
            m_dcfldProductNutritionSugars = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductNutritionSugars, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductNutritionSugars.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductNutritionSugars)
            m_dcfldProductNutritionCarbTotal = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductNutritionCarbTotal, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductNutritionCarbTotal.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductNutritionCarbTotal)
            m_dcfldProductNutritionFat = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductNutritionFat, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductNutritionFat.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductNutritionFat)
            m_dcfldProductNutritionProtein = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductNutritionProtein, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductNutritionProtein.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductNutritionProtein)
            m_dcfldProductNutritionEnergy = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductNutritionEnergy, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductNutritionEnergy.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductNutritionEnergy)
            m_dcfldProductNutritionSize = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductNutritionSize, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductNutritionSize.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductNutritionSize)
            m_dcfldProductNutritionServes = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductNutritionServes, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductNutritionServes.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductNutritionServes)
            m_dcfldProductCategoryID = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductCategoryID, GetType(Long), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductCategoryID.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductCategoryID)
            m_dcfldProductNutritionFatTotal = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductNutritionFatTotal, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductNutritionFatTotal.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductNutritionFatTotal)
            ' The custom fields are added in the order 3, 2, 1 and then text 2, 1, so their
            ' ordinals run opposite to their numbers. fldProductCustom3 is ordinal 61,
            ' fldProductCustom1 is 63 and fldProductCustomText1 is 65.
            m_dcfldProductCustom3 = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductCustom3, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductCustom3.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductCustom3)
            m_dcfldProductCustom2 = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductCustom2, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductCustom2.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductCustom2)
            m_dcfldProductCustom1 = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductCustom1, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductCustom1.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductCustom1)
            m_dcfldProductCustomText2 = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductCustomText2, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductCustomText2.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductCustomText2)
            m_dcfldProductCustomText1 = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductCustomText1, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductCustomText1.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductCustomText1)
            m_dcfldProductPackedWeight = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductPackedWeight, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductPackedWeight.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductPackedWeight)
            ' Retail cost is ordinal 67 and prices 1 to 6 are 68 to 73. Prices 7 to 10 are added
            ' later at 80 to 83, after the retail-ready and picked-target columns, so the price
            ' numbers do not map to one contiguous ordinal range.
            m_dcfldPriceRetailCost = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldPriceRetailCost, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldPriceRetailCost.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldPriceRetailCost)
            m_dcfldPriceRetailPrice1 = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldPriceRetailPrice1, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldPriceRetailPrice1.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldPriceRetailPrice1)
            m_dcfldPriceRetailPrice2 = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldPriceRetailPrice2, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldPriceRetailPrice2.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldPriceRetailPrice2)
            m_dcfldPriceRetailPrice3 = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldPriceRetailPrice3, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldPriceRetailPrice3.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldPriceRetailPrice3)
            m_dcfldPriceRetailPrice4 = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldPriceRetailPrice4, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldPriceRetailPrice4.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldPriceRetailPrice4)
            m_dcfldPriceRetailPrice5 = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldPriceRetailPrice5, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldPriceRetailPrice5.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldPriceRetailPrice5)
            m_dcfldPriceRetailPrice6 = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldPriceRetailPrice6, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldPriceRetailPrice6.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldPriceRetailPrice6)
            m_dcfldProductRetailReadyDescription = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductRetailReadyDescription, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductRetailReadyDescription.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductRetailReadyDescription)
            m_dcfldProductRetailReadyPackage = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductRetailReadyPackage, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductRetailReadyPackage.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductRetailReadyPackage)
            ' Picked target is an Integer count, while the picked target weight that follows is a
            ' Decimal.
            m_dcfldProductPickedTarget = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductPickedTarget, GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductPickedTarget.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductPickedTarget)
            m_dcfldProductPickedTargetWeight = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductPickedTargetWeight, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductPickedTargetWeight.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductPickedTargetWeight)
            m_dcfldProductRetailReadyFixWeight = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductRetailReadyFixWeight, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductRetailReadyFixWeight.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductRetailReadyFixWeight)
            ' Pieces-dependent is a nullable Boolean, so it has the same three-state behaviour
            ' described for Active.
            m_dcfldProductPiecesDependent = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductPiecesDependent, GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductPiecesDependent.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductPiecesDependent)
            m_dcfldPriceRetailPrice7 = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldPriceRetailPrice7, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldPriceRetailPrice7.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldPriceRetailPrice7)
            m_dcfldPriceRetailPrice8 = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldPriceRetailPrice8, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldPriceRetailPrice8.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldPriceRetailPrice8)
            m_dcfldPriceRetailPrice9 = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldPriceRetailPrice9, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldPriceRetailPrice9.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldPriceRetailPrice9)
            m_dcfldPriceRetailPrice10 = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldPriceRetailPrice10, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldPriceRetailPrice10.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldPriceRetailPrice10)
            m_dcfldProductHideReplenishment = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductHideReplenishment, GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductHideReplenishment.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductHideReplenishment)
            m_dcfldProductWarningDays = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductWarningDays, GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductWarningDays.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductWarningDays)
            m_dcfldProductFrozen = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductFrozen, GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductFrozen.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductFrozen)
            m_dcfldProductExport = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductExport, GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductExport.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductExport)
            ' The shabu-shabu and yakiniku grade IDs are required like the six near the top. They
            ' sit at ordinals 88 and 89, apart from that group at 9 to 14.
            m_dcfldMSAShabuShabuGradeID = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldMSAShabuShabuGradeID, GetType(Long), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldMSAShabuShabuGradeID.AllowDBNull = False
            MyBase.Columns.Add(m_dcfldMSAShabuShabuGradeID)
            m_dcfldMSAYakinikuGradeID = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldMSAYakinikuGradeID, GetType(Long), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldMSAYakinikuGradeID.AllowDBNull = False
            MyBase.Columns.Add(m_dcfldMSAYakinikuGradeID)
            ' From here most fields and name constants drop the fld prefix (m_dcProductIsSynch,
            ' FieldNameProductIsSynch), while Custom4 and Custom5 keep it. Whatever the prefix,
            ' the column's name in Columns is the value of the constant.
            m_dcProductIsSynch = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNameProductIsSynch, GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            m_dcProductIsSynch.AllowDBNull = True
            MyBase.Columns.Add(m_dcProductIsSynch)
            m_dcProductLabel = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNameProductLabel, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            m_dcProductLabel.AllowDBNull = True
            MyBase.Columns.Add(m_dcProductLabel)
            ' Min price and price 2 are nullable Decimals kept separate from the numbered retail
            ' price columns above.
            m_dcProductMinPrice = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNameProductMinPrice, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            m_dcProductMinPrice.AllowDBNull = True
            MyBase.Columns.Add(m_dcProductMinPrice)
            m_dcProductPrice2 = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNameProductPrice2, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            m_dcProductPrice2.AllowDBNull = True
            MyBase.Columns.Add(m_dcProductPrice2)
            m_dcfldProductCustom4 = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductCustom4, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductCustom4.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductCustom4)
            m_dcfldProductCustom5 = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNamefldProductCustom5, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            m_dcfldProductCustom5.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldProductCustom5)
            ' The colour columns accept any text, so nothing in this table checks that a value
            ' names a valid colour.
            m_dcProductPosForeColor = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNameProductPosForeColor, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            m_dcProductPosForeColor.AllowDBNull = True
            MyBase.Columns.Add(m_dcProductPosForeColor)
            m_dcProductPosBackColor = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNameProductPosBackColor, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            m_dcProductPosBackColor.AllowDBNull = True
            MyBase.Columns.Add(m_dcProductPosBackColor)
            ' Sort order is the last column, ordinal 98, making 99 columns in all. A column
            ' appended after it takes ordinal 99 without shifting any existing index.
            m_dcProductPosSortOrder = New Global.System.Data.DataColumn(clsDbPRODUCT.FieldNameProductPosSortOrder, GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            m_dcProductPosSortOrder.AllowDBNull = True
            MyBase.Columns.Add(m_dcProductPosSortOrder)
        End Sub

        ''' <summary>
        ''' Returns a detached row. MyBase.NewRow builds it through NewRowFromBuilder below, which
        ''' always returns a clsDrPRODUCT, so this CType succeeds. The row is not in Rows until it
        ''' is added, and all its columns start as DBNull, so the required columns from InitClass
        ''' must be set before that add.
        ''' </summary>
        Public Function NewPRODUCTRow() As clsDrPRODUCT
            Return CType(MyBase.NewRow, clsDrPRODUCT)
        End Function

        ''' <summary>
        ''' The base table calls this to build each row it creates. Returning clsDrPRODUCT here is
        ''' what makes the casts in NewPRODUCTRow and in the three event overrides below succeed.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New clsDrPRODUCT(builder)
        End Function

        ''' <summary>
        ''' Reports the row class to the base table. It has to name the same type that
        ''' NewRowFromBuilder returns, or the base would report a type its rows do not have.
        ''' </summary>
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(clsDrPRODUCT)
        End Function

        ''' <summary>
        ''' Runs after a row has been added, changed, committed or rolled back, with e.Action
        ''' telling which. The base call comes first, so handlers of the untyped RowChanged event
        ''' are notified before handlers of the typed one.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            ' PRODUCTRowChangedEvent is the backing delegate VB creates for the PRODUCTRowChanged
            ' event. Testing it means no event-args object is built unless a handler is attached.
            If (Not (Me.PRODUCTRowChangedEvent) Is Nothing) Then
                RaiseEvent PRODUCTRowChanged(Me, New clsDtPRODUCTRowChangeEventArgs(CType(e.Row, clsDrPRODUCT), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Runs before the change is applied to the row, in the same base-then-typed order. An
        ''' exception thrown by a handler of either event propagates out to the code making the
        ''' change.
        ''' </summary>
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.PRODUCTRowChangingEvent) Is Nothing) Then
                RaiseEvent PRODUCTRowChanging(Me, New clsDtPRODUCTRowChangeEventArgs(CType(e.Row, clsDrPRODUCT), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Runs after a row is deleted. The row's current values can no longer be read, so a
        ''' handler reading columns through e.Row gets a DeletedRowInaccessibleException. The
        ''' Original version stays readable when the row had one.
        ''' </summary>
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.PRODUCTRowDeletedEvent) Is Nothing) Then
                RaiseEvent PRODUCTRowDeleted(Me, New clsDtPRODUCTRowChangeEventArgs(CType(e.Row, clsDrPRODUCT), e.Action))
            End If
        End Sub

    End Class

End Class
