' Keeps the typed product table: it appends product rows, clones the table without losing its
' typed class, and binds the table's cached column fields to its live columns. A new row is made
' by NewRow, filled in a single positional ItemArray assignment and then appended, so the argument
' order must match the column order. Clone depends on CreateInstance to produce a clsDtProduct
' that it can cast, and then calls InitVars. InitVars must run whenever the table's columns have
' been created or replaced, so that the m_dc fields refer to this table's own DataColumn objects.
Partial Public NotInheritable Class clsDbProduct

    Partial Public Class clsDtProduct
        Inherits TypedTableBase(Of clsDbProduct.clsDrProduct)

        ''' <summary>
        ''' Appends a row the caller built. The row should come from this table's NewRow and must
        ''' not already be in a table, because Rows.Add throws ArgumentException for a row owned by
        ''' another table or added twice. Rows.Add also enforces any unique or non-null rules on the
        ''' columns.
        ''' </summary>
        Public Overloads Sub AddProductRow(ByVal row As clsDrProduct)
            Me.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' Builds, fills and appends a row in one call, and returns it so the caller can keep
        ''' working with it. Each parameter feeds the column at the same position. Value-typed
        ''' parameters cannot carry DBNull: passing Nothing for fldProductLastPrint stores
        ''' Date.MinValue (1 January 0001), and passing Nothing for fldProductPrice stores 0. To
        ''' leave such a column null, build the row yourself and use the other overload.
        ''' </summary>
        Public Overloads Function AddProductRow(ByVal fldProductCode As String, ByVal fldProductEANBarcode As Long, ByVal fldProductGeneralStatement As String, ByVal fldProductDescription As String, ByVal fldProductFixWeight As Decimal,
            ByVal fldProductMinWeight As Decimal, ByVal fldProductMaxWeight As Decimal, ByVal fldProductMSAGrade As Short, ByVal fldProductHungStyle As String, ByVal fldMSAGrillGradeID As Long, ByVal fldMSACornGradeID As Long,
            ByVal fldMSARoastGradeID As Long, ByVal fldMSAStirFryGradeID As Long, ByVal fldMSASlowCookGradeID As Long, ByVal fldMSAThinSliceGradeID As Long, ByVal fldProductActive As Boolean, ByVal fldProductEnterPieces As Boolean,
            ByVal fldProductPrice As Decimal, ByVal fldProductUseExpiry As Boolean, ByVal fldProductTareWeight As Decimal, ByVal fldProductTypeID As Integer, ByVal fldProductTax As Boolean, ByVal fldProductWeightBase As Boolean, ByVal fldSpecieCode As Short,
            ByVal fldProductPackage As String, ByVal fldProductGrade As String, ByVal fldProductAccountingCode As String, ByVal fldProductMinLevel As Decimal, ByVal fldProductValue As Decimal, ByVal fldProductLevel As Decimal, ByVal fldProductPieces As Integer,
            ByVal fldProductMinLevel2 As Decimal, ByVal fldProductMaxLevel As Decimal, ByVal fldProductLevelDays As String, ByVal fldProductLevelDays2 As String, ByVal fldProductLastPrint As Date, ByVal fldProductTriger As Boolean, ByVal fldProductLastWarning As Date,
            ByVal fldProductMaxLevel2 As Decimal, ByVal fldProductLevelWeight As Decimal, ByVal fldProductCounter As Boolean, ByVal fldProductShelfSize As Integer, ByVal fldProductPicked As Integer, ByVal fldProductLocationID As Long, ByVal fldProductCustCode As String,
            ByVal fldProductNonInventory As Boolean, ByVal fldProductPackets As Decimal, ByVal fldProductPacked As Decimal, ByVal fldProductPackedWeight As Decimal, ByVal fldProductNutritionAllergens As String, ByVal fldProductNutritionIngredients As String,
            ByVal fldProductNutritionPotassium As Decimal, ByVal fldProductNutritionSodium As Decimal, ByVal fldProductNutritionSugars As Decimal, ByVal fldProductNutritionCarbTotal As Decimal, ByVal fldProductNutritionFat As Decimal, ByVal fldProductNutritionFatTotal As Decimal,
            ByVal fldProductNutritionProtein As Decimal, ByVal fldProductNutritionEnergy As Decimal, ByVal fldProductNutritionSize As Decimal, ByVal fldProductNutritionServes As Decimal, ByVal fldProductCategoryID As Long, ByVal fldProductCustom1 As String, ByVal fldProductCustom2 As String, ByVal fldProductCustom3 As String, ByVal fldProductCustomText1 As String, ByVal fldProductCustomText2 As String, ByVal fldProductRetailReadyPackage As String, ByVal fldPriceRetailCost As Decimal, ByVal fldPriceRetailPrice1 As Decimal, ByVal fldPriceRetailPrice2 As Decimal, ByVal fldPriceRetailPrice3 As Decimal, ByVal fldPriceRetailPrice4 As Decimal, ByVal fldPriceRetailPrice5 As Decimal, ByVal fldPriceRetailPrice6 As Decimal, ByVal fldProductRetailReadyDescription As String, ByVal fldProductPickedTarget As Integer, ByVal fldProductPickedTargetWeight As Decimal, ByVal fldProductRetailReadyFixWeight As Decimal, ByVal fldProductPiecesDependent As Boolean, ByVal fldPriceRetailPrice7 As Decimal, ByVal fldPriceRetailPrice8 As Decimal, ByVal fldPriceRetailPrice9 As Decimal, ByVal fldPriceRetailPrice10 As Decimal, ByVal fldProductHideReplenishment As Boolean, ByVal fldProductWarningDays As Integer, ByVal fldMSAShabuShabuGradeID As Long, ByVal fldMSAYakinikuGradeID As Long, ByVal fldProductFrozen As Boolean, ByVal fldProductExport As Boolean,
            ByVal fldProductCustom4 As String, ByVal fldProductCustom5 As String, ByVal ProductIsSynch As Boolean, ByVal ProductLabel As String, ByVal ProductPrice2 As Decimal, ByVal ProductPosForeColor As String,
            ByVal ProductPosBackColor As String, ByVal ProductPosSortOrder As Integer, ByVal ProductMinPrice As Decimal) As clsDrProduct

            ' NewRow gives a detached row whose columns hold their default values. The cast
            ' assumes the table produces clsDrProduct rows; a different row type would raise
            ' InvalidCastException here.
            Dim rowclsDrProduct As clsDrProduct = CType(Me.NewRow, clsDrProduct)

            ' The array is matched to columns by ordinal, not by name, so its order must follow
            ' the table's column order. That order is the same sequence InitVars walks. Moving a
            ' parameter, or a column in the schema, would silently put values into the wrong
            ' columns, or raise a conversion error when the types disagree.
            Dim columnValuesArray() As Object = New Object() {fldProductCode, fldProductEANBarcode, fldProductGeneralStatement, fldProductDescription, fldProductFixWeight,
            fldProductMinWeight, fldProductMaxWeight, fldProductMSAGrade, fldProductHungStyle, fldMSAGrillGradeID, fldMSACornGradeID, fldMSARoastGradeID,
            fldMSAStirFryGradeID, fldMSASlowCookGradeID, fldMSAThinSliceGradeID, fldProductActive, fldProductEnterPieces, fldProductPrice, fldProductUseExpiry, fldProductTareWeight,
            fldProductTypeID, fldProductTax, fldProductWeightBase, fldSpecieCode, fldProductPackage, fldProductGrade, fldProductAccountingCode, fldProductMinLevel,
            fldProductValue, fldProductLevel, fldProductPieces, fldProductMinLevel2, fldProductMaxLevel, fldProductLevelDays, fldProductLevelDays2, fldProductLastPrint,
            fldProductTriger, fldProductLastWarning, fldProductMaxLevel2, fldProductLevelWeight, fldProductCounter, fldProductShelfSize, fldProductPicked, fldProductLocationID, fldProductCustCode, fldProductNonInventory, fldProductPackets, fldProductPacked,
            fldProductPackedWeight, fldProductNutritionAllergens, fldProductNutritionIngredients, fldProductNutritionPotassium, fldProductNutritionSodium, fldProductNutritionSugars, fldProductNutritionCarbTotal, fldProductNutritionFat, fldProductNutritionFatTotal,
            fldProductNutritionProtein, fldProductNutritionEnergy, fldProductNutritionSize, fldProductNutritionServes, fldProductCategoryID, fldProductCustom1, fldProductCustom2, fldProductCustom3, fldProductCustomText1, fldProductCustomText2, fldProductRetailReadyPackage,
            fldPriceRetailCost, fldPriceRetailPrice1, fldPriceRetailPrice2, fldPriceRetailPrice3, fldPriceRetailPrice4, fldPriceRetailPrice5, fldPriceRetailPrice6, fldProductRetailReadyDescription, fldProductPickedTarget, fldProductPickedTargetWeight, fldProductRetailReadyFixWeight,
            fldProductPiecesDependent, fldPriceRetailPrice7, fldPriceRetailPrice8, fldPriceRetailPrice9, fldPriceRetailPrice10, fldProductHideReplenishment, fldProductWarningDays, fldMSAShabuShabuGradeID, fldMSAYakinikuGradeID, fldProductFrozen, fldProductExport,
            fldProductCustom4, fldProductCustom5, ProductIsSynch, ProductLabel, ProductPrice2, ProductPosForeColor,
            ProductPosBackColor, ProductPosSortOrder, ProductMinPrice}
            ' The ItemArray setter converts each element to its column's DataType and throws
            ' ArgumentException when it cannot, for example text in a Decimal column. Elements
            ' that are Nothing are skipped and keep the column default. A String parameter passed
            ' as Nothing therefore leaves that column at its default instead of storing an empty
            ' string. An array longer than the column count throws.
            rowclsDrProduct.ItemArray = columnValuesArray

            ' The row stays detached until this point, so the constraint and null checks happen
            ' here. If they fail, nothing is added and the exception reaches the caller.
            Me.Rows.Add(rowclsDrProduct)

            ' The returned row is the same object that is now in Rows, so later edits to it change
            ' the table's data.
            Return rowclsDrProduct

        End Function

        ''' <summary>
        ''' Overridden so that a clone is typed and its cached column fields are usable.
        ''' </summary>
        Public Overrides Function Clone() As DataTable
            ' The base Clone copies the schema but no rows. It gets its new instance from
            ' CreateInstance, which is why this cast to clsDtProduct succeeds.
            Dim cln As clsDtProduct = CType(MyBase.Clone, clsDtProduct)
            ' The clone owns separate DataColumn objects, so its m_dc fields are bound to its own
            ' Columns. Without this step they would not refer to the clone's columns.
            cln.InitVars()
            ' Returned as DataTable to match the base signature; callers cast it back to
            ' clsDtProduct.
            Return cln
        End Function

        ''' <summary>
        ''' DataTable.Clone and Copy call this to build the new table. Returning the typed class
        ''' here is what keeps the result a clsDtProduct instead of a plain DataTable.
        ''' </summary>
        Protected Overrides Function CreateInstance() As DataTable
            ' Only a bare instance is created here; the base class copies the columns and
            ' constraints into it afterwards.
            Return New clsDtProduct
        End Function

        ''' <summary>
        ''' Caches a reference to each column by looking it up by name, using the field-name
        ''' constants on clsDbProduct. It must be called again after the column set is rebuilt, as
        ''' Clone does. The DataColumnCollection string indexer returns Nothing for a name it does
        ''' not find, so a renamed or missing column leaves its field Nothing instead of failing
        ''' here.
        ''' </summary>
        Friend Sub InitVars()
            ' The lookup tries an exact name match first. It falls back to a case-insensitive
            ' match only when that match is unambiguous, so the constants' casing need not match
            ' the schema exactly.
            Me.m_dcfldProductCode = MyBase.Columns(clsDbProduct.FieldNamefldProductCode)
            Me.m_dcfldProductEANBarcode = MyBase.Columns(clsDbProduct.FieldNamefldProductEANBarcode)
            Me.m_dcfldProductGeneralStatement = MyBase.Columns(clsDbProduct.FieldNamefldProductGeneralStatement)
            Me.m_dcfldProductDescription = MyBase.Columns(clsDbProduct.FieldNamefldProductDescription)
            Me.m_dcfldProductFixWeight = MyBase.Columns(clsDbProduct.FieldNamefldProductFixWeight)
            Me.m_dcfldProductMinWeight = MyBase.Columns(clsDbProduct.FieldNamefldProductMinWeight)
            Me.m_dcfldProductMaxWeight = MyBase.Columns(clsDbProduct.FieldNamefldProductMaxWeight)
            Me.m_dcfldProductMSAGrade = MyBase.Columns(clsDbProduct.FieldNamefldProductMSAGrade)
            Me.m_dcfldProductHungStyle = MyBase.Columns(clsDbProduct.FieldNamefldProductHungStyle)
            Me.m_dcfldMSAGrillGradeID = MyBase.Columns(clsDbProduct.FieldNamefldMSAGrillGradeID)
            Me.m_dcfldMSACornGradeID = MyBase.Columns(clsDbProduct.FieldNamefldMSACornGradeID)
            Me.m_dcfldMSARoastGradeID = MyBase.Columns(clsDbProduct.FieldNamefldMSARoastGradeID)
            Me.m_dcfldMSAStirFryGradeID = MyBase.Columns(clsDbProduct.FieldNamefldMSAStirFryGradeID)
            Me.m_dcfldMSASlowCookGradeID = MyBase.Columns(clsDbProduct.FieldNamefldMSASlowCookGradeID)
            Me.m_dcfldMSAThinSliceGradeID = MyBase.Columns(clsDbProduct.FieldNamefldMSAThinSliceGradeID)
            ' Each assignment only stores a reference and does not copy the column. A column
            ' removed from the table later would still be held by its field until InitVars runs
            ' again.
            Me.m_dcfldProductActive = MyBase.Columns(clsDbProduct.FieldNamefldProductActive)
            Me.m_dcfldProductEnterPieces = MyBase.Columns(clsDbProduct.FieldNamefldProductEnterPieces)
            Me.m_dcfldProductPrice = MyBase.Columns(clsDbProduct.FieldNamefldProductPrice)
            Me.m_dcfldProductUseExpiry = MyBase.Columns(clsDbProduct.FieldNamefldProductUseExpiry)
            Me.m_dcfldProductTareWeight = MyBase.Columns(clsDbProduct.FieldNamefldProductTareWeight)
            Me.m_dcfldProductTypeID = MyBase.Columns(clsDbProduct.FieldNamefldProductTypeID)
            Me.m_dcfldProductTax = MyBase.Columns(clsDbProduct.FieldNamefldProductTax)
            Me.m_dcfldProductWeightBase = MyBase.Columns(clsDbProduct.FieldNamefldProductWeightBase)
            Me.m_dcfldSpecieCode = MyBase.Columns(clsDbProduct.FieldNamefldSpecieCode)
            Me.m_dcfldProductPackage = MyBase.Columns(clsDbProduct.FieldNamefldProductPackage)
            Me.m_dcfldProductGrade = MyBase.Columns(clsDbProduct.FieldNamefldProductGrade)
            Me.m_dcfldProductAccountingCode = MyBase.Columns(clsDbProduct.FieldNamefldProductAccountingCode)
            Me.m_dcfldProductMinLevel = MyBase.Columns(clsDbProduct.FieldNamefldProductMinLevel)
            Me.m_dcfldProductValue = MyBase.Columns(clsDbProduct.FieldNamefldProductValue)
            Me.m_dcfldProductLevel = MyBase.Columns(clsDbProduct.FieldNamefldProductLevel)
            Me.m_dcfldProductPieces = MyBase.Columns(clsDbProduct.FieldNamefldProductPieces)
            Me.m_dcfldProductMinLevel2 = MyBase.Columns(clsDbProduct.FieldNamefldProductMinLevel2)
            Me.m_dcfldProductMaxLevel = MyBase.Columns(clsDbProduct.FieldNamefldProductMaxLevel)
            Me.m_dcfldProductLevelDays = MyBase.Columns(clsDbProduct.FieldNamefldProductLevelDays)
            Me.m_dcfldProductLevelDays2 = MyBase.Columns(clsDbProduct.FieldNamefldProductLevelDays2)
            Me.m_dcfldProductLastPrint = MyBase.Columns(clsDbProduct.FieldNamefldProductLastPrint)
            Me.m_dcfldProductTriger = MyBase.Columns(clsDbProduct.FieldNamefldProductTriger)
            Me.m_dcfldProductLastWarning = MyBase.Columns(clsDbProduct.FieldNamefldProductLastWarning)
            Me.m_dcfldProductMaxLevel2 = MyBase.Columns(clsDbProduct.FieldNamefldProductMaxLevel2)
            Me.m_dcfldProductLevelWeight = MyBase.Columns(clsDbProduct.FieldNamefldProductLevelWeight)
            Me.m_dcfldProductCounter = MyBase.Columns(clsDbProduct.FieldNamefldProductCounter)
            Me.m_dcfldProductShelfSize = MyBase.Columns(clsDbProduct.FieldNamefldProductShelfSize)
            Me.m_dcfldProductPicked = MyBase.Columns(clsDbProduct.FieldNamefldProductPicked)
            ' The sequence here follows the parameter order of the long AddProductRow overload.
            ' Keep both in step when adding or reordering columns.
            Me.m_dcfldProductLocationID = MyBase.Columns(clsDbProduct.FieldNamefldProductLocationID)
            Me.m_dcfldProductCustCode = MyBase.Columns(clsDbProduct.FieldNamefldProductCustCode)
            Me.m_dcfldProductNonInventory = MyBase.Columns(clsDbProduct.FieldNamefldProductNonInventory)
            Me.m_dcfldProductPackets = MyBase.Columns(clsDbProduct.FieldNamefldProductPackets)
            Me.m_dcfldProductPacked = MyBase.Columns(clsDbProduct.FieldNamefldProductPacked)
            Me.m_dcfldProductPackedWeight = MyBase.Columns(clsDbProduct.FieldNamefldProductPackedWeight)
            ' The nutrition fields from here through fldProductNutritionServes are held together,
            ' matching their run in the value array of AddProductRow.
            Me.m_dcfldProductNutritionAllergens = MyBase.Columns(clsDbProduct.FieldNamefldProductNutritionAllergens)
            Me.m_dcfldProductNutritionIngredients = MyBase.Columns(clsDbProduct.FieldNamefldProductNutritionIngredients)
            Me.m_dcfldProductNutritionPotassium = MyBase.Columns(clsDbProduct.FieldNamefldProductNutritionPotassium)
            Me.m_dcfldProductNutritionSodium = MyBase.Columns(clsDbProduct.FieldNamefldProductNutritionSodium)
            Me.m_dcfldProductNutritionSugars = MyBase.Columns(clsDbProduct.FieldNamefldProductNutritionSugars)
            Me.m_dcfldProductNutritionCarbTotal = MyBase.Columns(clsDbProduct.FieldNamefldProductNutritionCarbTotal)
            Me.m_dcfldProductNutritionFat = MyBase.Columns(clsDbProduct.FieldNamefldProductNutritionFat)
            Me.m_dcfldProductNutritionFatTotal = MyBase.Columns(clsDbProduct.FieldNamefldProductNutritionFatTotal)
            Me.m_dcfldProductNutritionProtein = MyBase.Columns(clsDbProduct.FieldNamefldProductNutritionProtein)
            Me.m_dcfldProductNutritionEnergy = MyBase.Columns(clsDbProduct.FieldNamefldProductNutritionEnergy)
            Me.m_dcfldProductNutritionSize = MyBase.Columns(clsDbProduct.FieldNamefldProductNutritionSize)
            Me.m_dcfldProductNutritionServes = MyBase.Columns(clsDbProduct.FieldNamefldProductNutritionServes)
            Me.m_dcfldProductCategoryID = MyBase.Columns(clsDbProduct.FieldNamefldProductCategoryID)
            Me.m_dcfldProductCustom1 = MyBase.Columns(clsDbProduct.FieldNamefldProductCustom1)
            Me.m_dcfldProductCustom2 = MyBase.Columns(clsDbProduct.FieldNamefldProductCustom2)
            Me.m_dcfldProductCustom3 = MyBase.Columns(clsDbProduct.FieldNamefldProductCustom3)
            Me.m_dcfldProductCustomText1 = MyBase.Columns(clsDbProduct.FieldNamefldProductCustomText1)
            Me.m_dcfldProductCustomText2 = MyBase.Columns(clsDbProduct.FieldNamefldProductCustomText2)
            Me.m_dcfldProductRetailReadyPackage = MyBase.Columns(clsDbProduct.FieldNamefldProductRetailReadyPackage)
            ' The retail price columns are not contiguous: prices 1 to 6 come here, while prices 7
            ' to 10 come later, after fldProductPiecesDependent. That order mirrors the value
            ' array and must not be "tidied" into numeric order unless the columns move too.
            Me.m_dcfldPriceRetailCost = MyBase.Columns(clsDbProduct.FieldNamefldPriceRetailCost)
            Me.m_dcfldPriceRetailPrice1 = MyBase.Columns(clsDbProduct.FieldNamefldPriceRetailPrice1)
            Me.m_dcfldPriceRetailPrice2 = MyBase.Columns(clsDbProduct.FieldNamefldPriceRetailPrice2)
            Me.m_dcfldPriceRetailPrice3 = MyBase.Columns(clsDbProduct.FieldNamefldPriceRetailPrice3)
            Me.m_dcfldPriceRetailPrice4 = MyBase.Columns(clsDbProduct.FieldNamefldPriceRetailPrice4)
            Me.m_dcfldPriceRetailPrice5 = MyBase.Columns(clsDbProduct.FieldNamefldPriceRetailPrice5)
            Me.m_dcfldPriceRetailPrice6 = MyBase.Columns(clsDbProduct.FieldNamefldPriceRetailPrice6)
            Me.m_dcfldProductRetailReadyDescription = MyBase.Columns(clsDbProduct.FieldNamefldProductRetailReadyDescription)
            Me.m_dcfldProductPickedTarget = MyBase.Columns(clsDbProduct.FieldNamefldProductPickedTarget)
            Me.m_dcfldProductPickedTargetWeight = MyBase.Columns(clsDbProduct.FieldNamefldProductPickedTargetWeight)
            Me.m_dcfldProductRetailReadyFixWeight = MyBase.Columns(clsDbProduct.FieldNamefldProductRetailReadyFixWeight)
            Me.m_dcfldProductPiecesDependent = MyBase.Columns(clsDbProduct.FieldNamefldProductPiecesDependent)
            ' These are the second run of retail price columns. Their position between
            ' fldProductPiecesDependent and fldProductHideReplenishment matches the value array of
            ' AddProductRow.
            Me.m_dcfldPriceRetailPrice7 = MyBase.Columns(clsDbProduct.FieldNamefldPriceRetailPrice7)
            Me.m_dcfldPriceRetailPrice8 = MyBase.Columns(clsDbProduct.FieldNamefldPriceRetailPrice8)
            Me.m_dcfldPriceRetailPrice9 = MyBase.Columns(clsDbProduct.FieldNamefldPriceRetailPrice9)
            Me.m_dcfldPriceRetailPrice10 = MyBase.Columns(clsDbProduct.FieldNamefldPriceRetailPrice10)
            Me.m_dcfldProductHideReplenishment = MyBase.Columns(clsDbProduct.FieldNamefldProductHideReplenishment)
            Me.m_dcfldProductWarningDays = MyBase.Columns(clsDbProduct.FieldNamefldProductWarningDays)
            Me.m_dcfldMSAShabuShabuGradeID = MyBase.Columns(clsDbProduct.FieldNamefldMSAShabuShabuGradeID)
            Me.m_dcfldMSAYakinikuGradeID = MyBase.Columns(clsDbProduct.FieldNamefldMSAYakinikuGradeID)
            Me.m_dcfldProductFrozen = MyBase.Columns(clsDbProduct.FieldNamefldProductFrozen)
            Me.m_dcfldProductExport = MyBase.Columns(clsDbProduct.FieldNamefldProductExport)
            Me.m_dcfldProductCustom4 = MyBase.Columns(clsDbProduct.FieldNamefldProductCustom4)
            Me.m_dcfldProductCustom5 = MyBase.Columns(clsDbProduct.FieldNamefldProductCustom5)
            ' The last few constants and fields drop the fld prefix used above. They are still
            ' bound the same way, and their AddProductRow parameters carry the same unprefixed
            ' names.
            Me.m_dcProductIsSynch = MyBase.Columns(clsDbProduct.FieldNameProductIsSynch)
            Me.m_dcProductLabel = MyBase.Columns(clsDbProduct.FieldNameProductLabel)
            Me.m_dcProductPrice2 = MyBase.Columns(clsDbProduct.FieldNameProductPrice2)
            Me.m_dcProductPosForeColor = MyBase.Columns(clsDbProduct.FieldNameProductPosForeColor)
            Me.m_dcProductPosBackColor = MyBase.Columns(clsDbProduct.FieldNameProductPosBackColor)
            Me.m_dcProductPosSortOrder = MyBase.Columns(clsDbProduct.FieldNameProductPosSortOrder)
            ' This is the last binding. A new column needs a field, a FieldName constant, a
            ' parameter and an array position in AddProductRow, and a line here, all at the same
            ' position.
            Me.m_dcProductMinPrice = MyBase.Columns(clsDbProduct.FieldNameProductMinPrice)
        End Sub

    End Class


End Class
