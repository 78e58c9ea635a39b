' A strongly typed product table that lives inside clsDbPRODUCT and holds clsDrPRODUCT rows. Rows
' get in one of two ways: the caller builds a row and hands it over, or the caller passes one
' value per column and the table builds the row, fills it by position and adds it. Every typed
' column accessor relies on cached DataColumn fields, and InitVars fills those fields by looking
' up each column by name. InitVars must therefore run again whenever a table instance gets its own
' columns. Clone does this for each copy, and CreateInstance supplies the derived type that Clone
' casts to.
Partial Public NotInheritable Class clsDbPRODUCT

    Partial Public Class clsDtPRODUCT
        Inherits TypedTableBase(Of clsDrPRODUCT)

        ''' <summary>
        ''' Adds a row that the caller has already built and filled, normally one taken from this
        ''' table's NewRow. DataRowCollection.Add throws if the row already belongs to this table or
        ''' to another table. It also checks any constraint the table carries, and a violation
        ''' throws instead of adding the row.
        ''' </summary>
        Public Overloads Sub AddPRODUCTRow(ByVal row As clsDrPRODUCT)
            ' The row moves from detached to added here, so RowChanged handlers and constraint
            ' checks see whatever values the caller set before this call.
            Me.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' Builds, fills and adds a row in one call, taking one argument per column. The arguments
        ''' are matched to columns by position, not by name. If two arguments of the same type are
        ''' swapped, the values land in the wrong columns without any error. Numeric, Boolean and
        ''' Date parameters are value types, so this overload cannot leave those columns as DBNull.
        ''' For that, use NewRow, set the fields, and call the other overload.
        ''' </summary>
        Public Overloads Function AddPRODUCTRow(ByVal fldProductCode As String, ByVal fldProductEANBarcode As Long, ByVal fldProductGeneralStatement As String, ByVal fldProductDescription As String, ByVal fldProductFixWeight As Decimal, ByVal fldProductMinWeight As Decimal, ByVal fldProductMaxWeight As Decimal, ByVal fldProductMSAGrade As Short, ByVal fldProductHungStyle As String, ByVal fldMSAGrillGradeID As Long, ByVal fldMSACornGradeID As Long, ByVal fldMSARoastGradeID As Long, ByVal fldMSAStirFryGradeID As Long, ByVal fldMSASlowCookGradeID As Long, ByVal fldMSAThinSliceGradeID As Long, ByVal fldProductActive As Boolean, ByVal fldProductEnterPieces As Boolean, ByVal fldProductPrice As Decimal, ByVal fldProductUseExpiry As Boolean, ByVal fldProductTareWeight As Decimal, ByVal fldProductTypeID As Integer, ByVal fldProductTax As Boolean, ByVal fldProductWeightBase As Boolean, ByVal fldSpecieCode As Short, ByVal fldProductPackage As String, ByVal fldProductGrade As String, ByVal fldProductAccountingCode As String, ByVal fldProductMinLevel As Decimal, ByVal fldProductValue As Decimal, ByVal fldProductLevel As Decimal, ByVal fldProductPieces As Integer, ByVal fldProductLevelWeight As Decimal, ByVal fldProductMaxLevel2 As Decimal, ByVal fldProductLastWarning As Date, ByVal fldProductTriger As Boolean, ByVal fldProductNonInventory As Boolean, ByVal fldProductLastPrint As Date, ByVal fldProductLevelDays2 As String, ByVal fldProductLevelDays As String, ByVal fldProductMaxLevel As Decimal, ByVal fldProductMinLevel2 As Decimal, ByVal fldProductCounter As Boolean, ByVal fldProductShelfSize As Integer, ByVal fldProductPicked As Integer, ByVal fldProductLocationID As Long, ByVal fldProductCustCode As String, ByVal fldProductPackets As Decimal, ByVal fldProductPacked As Decimal, ByVal fldProductNutritionAllergens As String, ByVal fldProductNutritionIngredients As String, ByVal fldProductNutritionPotassium As Decimal, ByVal fldProductNutritionSodium As Decimal, ByVal fldProductNutritionSugars As Decimal, ByVal fldProductNutritionCarbTotal As Decimal, ByVal fldProductNutritionFat As Decimal, ByVal fldProductNutritionProtein As Decimal, ByVal fldProductNutritionEnergy As Decimal, ByVal fldProductNutritionSize As Decimal, ByVal fldProductNutritionServes As Decimal, ByVal fldProductCategoryID As Long, ByVal fldProductNutritionFatTotal As Decimal, ByVal fldProductCustom3 As String, ByVal fldProductCustom2 As String, ByVal fldProductCustom1 As String, ByVal fldProductCustomText2 As String, ByVal fldProductCustomText1 As String, ByVal fldProductPackedWeight As Decimal, ByVal fldPriceRetailCost As Decimal, ByVal fldPriceRetailPrice1 As Decimal, ByVal fldPriceRetailPrice2 As Decimal, ByVal fldPriceRetailPrice3 As Decimal, ByVal fldPriceRetailPrice4 As Decimal, ByVal fldPriceRetailPrice5 As Decimal, ByVal fldPriceRetailPrice6 As Decimal, ByVal fldProductRetailReadyDescription As String, ByVal fldProductRetailReadyPackage As String, ByVal fldProductPickedTarget As Integer, ByVal fldProductPickedTargetWeight As Decimal, ByVal fldProductRetailReadyFixWeight As Decimal, ByVal fldProductPiecesDependent As Boolean, ByVal fldPriceRetailPrice7 As Decimal, ByVal fldPriceRetailPrice8 As Decimal, ByVal fldPriceRetailPrice9 As Decimal, ByVal fldPriceRetailPrice10 As Decimal, ByVal fldProductHideReplenishment As Boolean, ByVal fldProductWarningDays As Integer, ByVal fldProductFrozen As Boolean, ByVal fldProductExport As Boolean, ByVal fldMSAShabuShabuGradeID As Long, ByVal fldMSAYakinikuGradeID As Long, ByVal ProductIsSynch As Boolean, ByVal ProductLabel As String, ByVal ProductMinPrice As Decimal, ByVal ProductPrice2 As Decimal, ByVal fldProductCustom4 As String, ByVal fldProductCustom5 As String, ByVal ProductPosForeColor As String, ByVal ProductPosBackColor As String, ByVal ProductPosSortOrder As Integer) As clsDrPRODUCT
            Dim rowclsDrPRODUCT As clsDrPRODUCT = CType(Me.NewRow, clsDrPRODUCT)
            ' The element order must mirror the column order exactly. Element 0, fldProductCode,
            ' goes to column 0. Element 1, fldProductEANBarcode, goes to column 1. The pattern
            ' continues to the last element, ProductPosSortOrder. Adding or reordering a column
            ' means changing the parameter list, this array and InitVars together.
            Dim columnValuesArray() As Object = New Object() {fldProductCode, fldProductEANBarcode, fldProductGeneralStatement, fldProductDescription, fldProductFixWeight, fldProductMinWeight, fldProductMaxWeight, fldProductMSAGrade, fldProductHungStyle, fldMSAGrillGradeID, fldMSACornGradeID, fldMSARoastGradeID, fldMSAStirFryGradeID, fldMSASlowCookGradeID, fldMSAThinSliceGradeID, fldProductActive, fldProductEnterPieces, fldProductPrice, fldProductUseExpiry, fldProductTareWeight, fldProductTypeID, fldProductTax, fldProductWeightBase, fldSpecieCode, fldProductPackage, fldProductGrade, fldProductAccountingCode, fldProductMinLevel, fldProductValue, fldProductLevel, fldProductPieces, fldProductLevelWeight, fldProductMaxLevel2, fldProductLastWarning, fldProductTriger, fldProductNonInventory, fldProductLastPrint, fldProductLevelDays2, fldProductLevelDays, fldProductMaxLevel, fldProductMinLevel2, fldProductCounter, fldProductShelfSize, fldProductPicked, fldProductLocationID, fldProductCustCode, fldProductPackets, fldProductPacked, fldProductNutritionAllergens, fldProductNutritionIngredients, fldProductNutritionPotassium, fldProductNutritionSodium, fldProductNutritionSugars, fldProductNutritionCarbTotal, fldProductNutritionFat, fldProductNutritionProtein, fldProductNutritionEnergy, fldProductNutritionSize, fldProductNutritionServes, fldProductCategoryID, fldProductNutritionFatTotal, fldProductCustom3, fldProductCustom2, fldProductCustom1, fldProductCustomText2, fldProductCustomText1, fldProductPackedWeight, fldPriceRetailCost, fldPriceRetailPrice1, fldPriceRetailPrice2, fldPriceRetailPrice3, fldPriceRetailPrice4, fldPriceRetailPrice5, fldPriceRetailPrice6, fldProductRetailReadyDescription, fldProductRetailReadyPackage, fldProductPickedTarget, fldProductPickedTargetWeight, fldProductRetailReadyFixWeight, fldProductPiecesDependent, fldPriceRetailPrice7, fldPriceRetailPrice8, fldPriceRetailPrice9, fldPriceRetailPrice10, fldProductHideReplenishment, fldProductWarningDays, fldProductFrozen, fldProductExport, fldMSAShabuShabuGradeID, fldMSAYakinikuGradeID, ProductIsSynch, ProductLabel, ProductMinPrice, ProductPrice2, fldProductCustom4, fldProductCustom5, ProductPosForeColor, ProductPosBackColor, ProductPosSortOrder}
            ' ItemArray writes each element into the column at the same index and converts it to
            ' that column's DataType. An array with more elements than the table has columns
            ' throws ArgumentException. A value that cannot be converted also throws. In both
            ' cases the exception escapes before Add runs, so the table is left without the row.
            rowclsDrPRODUCT.ItemArray = columnValuesArray
            ' The row is attached only after every value is set, so constraints such as a key on
            ' fldProductCode are checked against the complete row.
            Me.Rows.Add(rowclsDrPRODUCT)
            ' Returns the same row object that is now in Rows, so later edits by the caller change
            ' the table's data directly.
            Return rowclsDrPRODUCT
        End Function

        ''' <summary>
        ''' Produces a table with the same schema but no rows. The override exists so the copy also
        ''' gets working typed column fields.
        ''' </summary>
        Public Overrides Function Clone() As DataTable
            ' MyBase.Clone creates the new table through CreateInstance and then copies the column
            ' definitions. That is why the cast to clsDtPRODUCT succeeds.
            Dim cln As clsDtPRODUCT = CType(MyBase.Clone, clsDtPRODUCT)
            ' Points the copy's cached column fields at the copy's own Columns collection. Without
            ' this, the typed accessors on the clone would not refer to the clone's columns.
            cln.InitVars()
            ' The caller receives the clone typed as DataTable and must cast it back to use the
            ' typed members.
            Return cln
        End Function

        ''' <summary>
        ''' DataTable calls this whenever it needs a fresh instance of the same type, for example
        ''' inside Clone. Returning the derived class keeps clones and copies as clsDtPRODUCT rather
        ''' than a plain DataTable.
        ''' </summary>
        Protected Overrides Function CreateInstance() As DataTable
            ' Creates a new, separate table each time, so a clone shares no column objects with
            ' its source.
            Return New clsDtPRODUCT
        End Function

        ''' <summary>
        ''' Refreshes every cached column field by looking its name up in the current Columns
        ''' collection. It is Friend so that other code inside clsDbPRODUCT can call it after the
        ''' columns are built or replaced. Each lookup uses the column-name constant that
        ''' clsDbPRODUCT defines for that field. If a name has no matching column, the string
        ''' indexer of DataColumnCollection returns Nothing. That field is then left empty without
        ''' any error.
        ''' </summary>
        Friend Sub InitVars()
            ' This is the first of the lookups. Each line pairs the m_dc field with the FieldName
            ' constant of the same suffix. A column added to the table needs one more line of this
            ' form.
            Me.m_dcfldProductCode = Me.Columns(clsDbPRODUCT.FieldNamefldProductCode)
            Me.m_dcfldProductEANBarcode = Me.Columns(clsDbPRODUCT.FieldNamefldProductEANBarcode)
            Me.m_dcfldProductGeneralStatement = Me.Columns(clsDbPRODUCT.FieldNamefldProductGeneralStatement)
            Me.m_dcfldProductDescription = Me.Columns(clsDbPRODUCT.FieldNamefldProductDescription)
            Me.m_dcfldProductFixWeight = Me.Columns(clsDbPRODUCT.FieldNamefldProductFixWeight)
            Me.m_dcfldProductMinWeight = Me.Columns(clsDbPRODUCT.FieldNamefldProductMinWeight)
            Me.m_dcfldProductMaxWeight = Me.Columns(clsDbPRODUCT.FieldNamefldProductMaxWeight)
            Me.m_dcfldProductMSAGrade = Me.Columns(clsDbPRODUCT.FieldNamefldProductMSAGrade)
            Me.m_dcfldProductHungStyle = Me.Columns(clsDbPRODUCT.FieldNamefldProductHungStyle)
            Me.m_dcfldMSAGrillGradeID = Me.Columns(clsDbPRODUCT.FieldNamefldMSAGrillGradeID)
            Me.m_dcfldMSACornGradeID = Me.Columns(clsDbPRODUCT.FieldNamefldMSACornGradeID)
            Me.m_dcfldMSARoastGradeID = Me.Columns(clsDbPRODUCT.FieldNamefldMSARoastGradeID)
            Me.m_dcfldMSAStirFryGradeID = Me.Columns(clsDbPRODUCT.FieldNamefldMSAStirFryGradeID)
            Me.m_dcfldMSASlowCookGradeID = Me.Columns(clsDbPRODUCT.FieldNamefldMSASlowCookGradeID)
            Me.m_dcfldMSAThinSliceGradeID = Me.Columns(clsDbPRODUCT.FieldNamefldMSAThinSliceGradeID)
            Me.m_dcfldProductActive = Me.Columns(clsDbPRODUCT.FieldNamefldProductActive)
            Me.m_dcfldProductEnterPieces = Me.Columns(clsDbPRODUCT.FieldNamefldProductEnterPieces)
            Me.m_dcfldProductPrice = Me.Columns(clsDbPRODUCT.FieldNamefldProductPrice)
            Me.m_dcfldProductUseExpiry = Me.Columns(clsDbPRODUCT.FieldNamefldProductUseExpiry)
            Me.m_dcfldProductTareWeight = Me.Columns(clsDbPRODUCT.FieldNamefldProductTareWeight)
            Me.m_dcfldProductTypeID = Me.Columns(clsDbPRODUCT.FieldNamefldProductTypeID)
            Me.m_dcfldProductTax = Me.Columns(clsDbPRODUCT.FieldNamefldProductTax)
            Me.m_dcfldProductWeightBase = Me.Columns(clsDbPRODUCT.FieldNamefldProductWeightBase)
            Me.m_dcfldSpecieCode = Me.Columns(clsDbPRODUCT.FieldNamefldSpecieCode)
            Me.m_dcfldProductPackage = Me.Columns(clsDbPRODUCT.FieldNamefldProductPackage)
            Me.m_dcfldProductGrade = Me.Columns(clsDbPRODUCT.FieldNamefldProductGrade)
            Me.m_dcfldProductAccountingCode = Me.Columns(clsDbPRODUCT.FieldNamefldProductAccountingCode)
            Me.m_dcfldProductMinLevel = Me.Columns(clsDbPRODUCT.FieldNamefldProductMinLevel)
            Me.m_dcfldProductValue = Me.Columns(clsDbPRODUCT.FieldNamefldProductValue)
            Me.m_dcfldProductLevel = Me.Columns(clsDbPRODUCT.FieldNamefldProductLevel)
            Me.m_dcfldProductPieces = Me.Columns(clsDbPRODUCT.FieldNamefldProductPieces)
            Me.m_dcfldProductLevelWeight = Me.Columns(clsDbPRODUCT.FieldNamefldProductLevelWeight)
            Me.m_dcfldProductMaxLevel2 = Me.Columns(clsDbPRODUCT.FieldNamefldProductMaxLevel2)
            Me.m_dcfldProductLastWarning = Me.Columns(clsDbPRODUCT.FieldNamefldProductLastWarning)
            ' The field and the constant keep the spelling Triger as it stands, and the lookup
            ' succeeds only if the real column uses that same spelling.
            Me.m_dcfldProductTriger = Me.Columns(clsDbPRODUCT.FieldNamefldProductTriger)
            Me.m_dcfldProductNonInventory = Me.Columns(clsDbPRODUCT.FieldNamefldProductNonInventory)
            Me.m_dcfldProductLastPrint = Me.Columns(clsDbPRODUCT.FieldNamefldProductLastPrint)
            Me.m_dcfldProductLevelDays2 = Me.Columns(clsDbPRODUCT.FieldNamefldProductLevelDays2)
            Me.m_dcfldProductLevelDays = Me.Columns(clsDbPRODUCT.FieldNamefldProductLevelDays)
            Me.m_dcfldProductMaxLevel = Me.Columns(clsDbPRODUCT.FieldNamefldProductMaxLevel)
            Me.m_dcfldProductMinLevel2 = Me.Columns(clsDbPRODUCT.FieldNamefldProductMinLevel2)
            Me.m_dcfldProductCounter = Me.Columns(clsDbPRODUCT.FieldNamefldProductCounter)
            Me.m_dcfldProductShelfSize = Me.Columns(clsDbPRODUCT.FieldNamefldProductShelfSize)
            Me.m_dcfldProductPicked = Me.Columns(clsDbPRODUCT.FieldNamefldProductPicked)
            Me.m_dcfldProductLocationID = Me.Columns(clsDbPRODUCT.FieldNamefldProductLocationID)
            Me.m_dcfldProductCustCode = Me.Columns(clsDbPRODUCT.FieldNamefldProductCustCode)
            Me.m_dcfldProductPackets = Me.Columns(clsDbPRODUCT.FieldNamefldProductPackets)
            Me.m_dcfldProductPacked = Me.Columns(clsDbPRODUCT.FieldNamefldProductPacked)
            Me.m_dcfldProductNutritionAllergens = Me.Columns(clsDbPRODUCT.FieldNamefldProductNutritionAllergens)
            Me.m_dcfldProductNutritionIngredients = Me.Columns(clsDbPRODUCT.FieldNamefldProductNutritionIngredients)
            Me.m_dcfldProductNutritionPotassium = Me.Columns(clsDbPRODUCT.FieldNamefldProductNutritionPotassium)
            Me.m_dcfldProductNutritionSodium = Me.Columns(clsDbPRODUCT.FieldNamefldProductNutritionSodium)
            Me.m_dcfldProductNutritionSugars = Me.Columns(clsDbPRODUCT.FieldNamefldProductNutritionSugars)
            Me.m_dcfldProductNutritionCarbTotal = Me.Columns(clsDbPRODUCT.FieldNamefldProductNutritionCarbTotal)
            Me.m_dcfldProductNutritionFat = Me.Columns(clsDbPRODUCT.FieldNamefldProductNutritionFat)
            Me.m_dcfldProductNutritionProtein = Me.Columns(clsDbPRODUCT.FieldNamefldProductNutritionProtein)
            Me.m_dcfldProductNutritionEnergy = Me.Columns(clsDbPRODUCT.FieldNamefldProductNutritionEnergy)
            Me.m_dcfldProductNutritionSize = Me.Columns(clsDbPRODUCT.FieldNamefldProductNutritionSize)
            Me.m_dcfldProductNutritionServes = Me.Columns(clsDbPRODUCT.FieldNamefldProductNutritionServes)
            Me.m_dcfldProductCategoryID = Me.Columns(clsDbPRODUCT.FieldNamefldProductCategoryID)
            Me.m_dcfldProductNutritionFatTotal = Me.Columns(clsDbPRODUCT.FieldNamefldProductNutritionFatTotal)
            Me.m_dcfldProductCustom3 = Me.Columns(clsDbPRODUCT.FieldNamefldProductCustom3)
            Me.m_dcfldProductCustom2 = Me.Columns(clsDbPRODUCT.FieldNamefldProductCustom2)
            Me.m_dcfldProductCustom1 = Me.Columns(clsDbPRODUCT.FieldNamefldProductCustom1)
            Me.m_dcfldProductCustomText2 = Me.Columns(clsDbPRODUCT.FieldNamefldProductCustomText2)
            Me.m_dcfldProductCustomText1 = Me.Columns(clsDbPRODUCT.FieldNamefldProductCustomText1)
            Me.m_dcfldProductPackedWeight = Me.Columns(clsDbPRODUCT.FieldNamefldProductPackedWeight)
            ' The retail price columns use the fldPrice prefix instead of fldProduct, so their
            ' constants and fields follow that prefix.
            Me.m_dcfldPriceRetailCost = Me.Columns(clsDbPRODUCT.FieldNamefldPriceRetailCost)
            Me.m_dcfldPriceRetailPrice1 = Me.Columns(clsDbPRODUCT.FieldNamefldPriceRetailPrice1)
            Me.m_dcfldPriceRetailPrice2 = Me.Columns(clsDbPRODUCT.FieldNamefldPriceRetailPrice2)
            Me.m_dcfldPriceRetailPrice3 = Me.Columns(clsDbPRODUCT.FieldNamefldPriceRetailPrice3)
            Me.m_dcfldPriceRetailPrice4 = Me.Columns(clsDbPRODUCT.FieldNamefldPriceRetailPrice4)
            Me.m_dcfldPriceRetailPrice5 = Me.Columns(clsDbPRODUCT.FieldNamefldPriceRetailPrice5)
            Me.m_dcfldPriceRetailPrice6 = Me.Columns(clsDbPRODUCT.FieldNamefldPriceRetailPrice6)
            Me.m_dcfldProductRetailReadyDescription = Me.Columns(clsDbPRODUCT.FieldNamefldProductRetailReadyDescription)
            Me.m_dcfldProductRetailReadyPackage = Me.Columns(clsDbPRODUCT.FieldNamefldProductRetailReadyPackage)
            Me.m_dcfldProductPickedTarget = Me.Columns(clsDbPRODUCT.FieldNamefldProductPickedTarget)
            Me.m_dcfldProductPickedTargetWeight = Me.Columns(clsDbPRODUCT.FieldNamefldProductPickedTargetWeight)
            Me.m_dcfldProductRetailReadyFixWeight = Me.Columns(clsDbPRODUCT.FieldNamefldProductRetailReadyFixWeight)
            Me.m_dcfldProductPiecesDependent = Me.Columns(clsDbPRODUCT.FieldNamefldProductPiecesDependent)
            ' fldPriceRetailPrice7 through fldPriceRetailPrice10 appear after
            ' fldProductPiecesDependent, not next to prices 1 to 6. The order of these lookups
            ' does not matter, because each one is by name. The order in AddPRODUCTRow does
            ' matter, and there these prices also follow fldProductPiecesDependent.
            Me.m_dcfldPriceRetailPrice7 = Me.Columns(clsDbPRODUCT.FieldNamefldPriceRetailPrice7)
            Me.m_dcfldPriceRetailPrice8 = Me.Columns(clsDbPRODUCT.FieldNamefldPriceRetailPrice8)
            Me.m_dcfldPriceRetailPrice9 = Me.Columns(clsDbPRODUCT.FieldNamefldPriceRetailPrice9)
            Me.m_dcfldPriceRetailPrice10 = Me.Columns(clsDbPRODUCT.FieldNamefldPriceRetailPrice10)
            Me.m_dcfldProductHideReplenishment = Me.Columns(clsDbPRODUCT.FieldNamefldProductHideReplenishment)
            Me.m_dcfldProductWarningDays = Me.Columns(clsDbPRODUCT.FieldNamefldProductWarningDays)
            Me.m_dcfldProductFrozen = Me.Columns(clsDbPRODUCT.FieldNamefldProductFrozen)
            Me.m_dcfldProductExport = Me.Columns(clsDbPRODUCT.FieldNamefldProductExport)
            Me.m_dcfldMSAShabuShabuGradeID = Me.Columns(clsDbPRODUCT.FieldNamefldMSAShabuShabuGradeID)
            Me.m_dcfldMSAYakinikuGradeID = Me.Columns(clsDbPRODUCT.FieldNamefldMSAYakinikuGradeID)
            ' From here on, several columns have no fld prefix. Their constants are named
            ' FieldName plus the bare column name, and their fields are named m_dc plus the bare
            ' column name.
            Me.m_dcProductIsSynch = Me.Columns(clsDbPRODUCT.FieldNameProductIsSynch)
            Me.m_dcProductLabel = Me.Columns(clsDbPRODUCT.FieldNameProductLabel)
            Me.m_dcProductMinPrice = Me.Columns(clsDbPRODUCT.FieldNameProductMinPrice)
            Me.m_dcProductPrice2 = Me.Columns(clsDbPRODUCT.FieldNameProductPrice2)
            Me.m_dcfldProductCustom4 = Me.Columns(clsDbPRODUCT.FieldNamefldProductCustom4)
            Me.m_dcfldProductCustom5 = Me.Columns(clsDbPRODUCT.FieldNamefldProductCustom5)
            Me.m_dcProductPosForeColor = Me.Columns(clsDbPRODUCT.FieldNameProductPosForeColor)
            Me.m_dcProductPosBackColor = Me.Columns(clsDbPRODUCT.FieldNameProductPosBackColor)
            ' This is the last lookup and matches the final element of the array in AddPRODUCTRow.
            ' Any new column must be added at the end of all three places, or at a matching
            ' position in the first two, to keep name lookup and positional filling in step.
            Me.m_dcProductPosSortOrder = Me.Columns(clsDbPRODUCT.FieldNameProductPosSortOrder)
        End Sub

    End Class
End Class
