' Gives each product row typed read and write access to its columns: shelf and picking counts,
' location and category IDs, packing figures, nutrition values, custom text fields and retail
' prices. Each property reads through the DataRow indexer with a column object held by m_dtProduct
' and converts the boxed value with CType. If that cast fails, the getter throws a
' StrongTypingException, and the setter writes the value back through the same indexer. Most
' columns also have an Is...Null test and a Set...Null writer. Callers test for null before
' reading, because a getter never falls back to a default for a missing value.
Partial Public NotInheritable Class clsDbProduct

  Partial Public Class clsDrProduct
    Inherits DataRow

    ''' <summary>
    ''' Passes the column object to DataRow.IsNull, so no lookup by column name happens. It returns
    ''' True only when the cell holds DBNull; a stored zero or empty string counts as present.
    ''' </summary>
    Public Function IsfldProductCounterNull() As Boolean
      Return Me.IsNull(Me.m_dtProduct.fldProductCounterColumn)
    End Function

    ''' <summary>
    ''' System.Convert.DBNull is the same object as DBNull.Value, so the column is marked missing
    ''' rather than set to zero. The write goes through the DataRow indexer, so a column that does
    ''' not allow DBNull can reject it.
    ''' </summary>
    Public Sub SetfldProductCounterNull()
      Me(Me.m_dtProduct.fldProductCounterColumn) = System.Convert.DBNull
    End Sub

    Public Property fldProductShelfSize() As Integer
      Get
        ' Only the conversion sits inside the Try. A DBNull cell makes CType throw
        ' InvalidCastException, which is rethrown as StrongTypingException with the original as
        ' InnerException. Example: a cell holding 12 returns 12, while a DBNull cell throws here.
        Try
          Return CType(Me(Me.m_dtProduct.fldProductShelfSizeColumn), Integer)
        Catch e As InvalidCastException
          ' The message text is fixed for each property and names the column, so the thrown
          ' exception shows which field was missing.
          Throw New Data.StrongTypingException("The value for column 'fldProductShelfSize' in table 'dtDataTable' is DBNull.", e)
        End Try
      End Get
      Set
        ' The Integer is boxed and handed to the DataRow indexer, which converts it to the
        ' column's declared type and raises the table's column-change events. The code does no
        ' range check, so 0 or a negative count is stored as given.
        Me(Me.m_dtProduct.fldProductShelfSizeColumn) = Value
      End Set
    End Property

    ''' <summary>
    ''' A True result means reading fldProductShelfSize would throw, so check this first whenever
    ''' the cell may be unset.
    ''' </summary>
    Public Function IsfldProductShelfSizeNull() As Boolean
      Return Me.IsNull(Me.m_dtProduct.fldProductShelfSizeColumn)
    End Function

    ''' <summary>
    ''' After this call IsfldProductShelfSizeNull returns True, and the getter throws until a new
    ''' value is assigned.
    ''' </summary>
    Public Sub SetfldProductShelfSizeNull()
      Me(Me.m_dtProduct.fldProductShelfSizeColumn) = System.Convert.DBNull
    End Sub

    Public Property fldProductPicked() As Integer
      Get
        ' CType from Object goes through the Visual Basic runtime conversion. If the cell held a
        ' Decimal 2.5, the result would be 2 (rounded half to even). An out-of-range value raises
        ' OverflowException, which this Catch does not intercept.
        Try
          Return CType(Me(Me.m_dtProduct.fldProductPickedColumn), Integer)
        Catch e As InvalidCastException
          Throw New Data.StrongTypingException("The value for column 'fldProductPicked' in table 'dtDataTable' is DBNull.", e)
        End Try
      End Get
      Set
        ' Assigning any value replaces a DBNull. The code keeps no link to fldProductShelfSize, so
        ' the two counts can take any values relative to each other.
        Me(Me.m_dtProduct.fldProductPickedColumn) = Value
      End Set
    End Property

    ''' <summary>
    ''' Returns True only for DBNull; a picked count of 0 reports False.
    ''' </summary>
    Public Function IsfldProductPickedNull() As Boolean
      Return Me.IsNull(Me.m_dtProduct.fldProductPickedColumn)
    End Function

    ''' <summary>
    ''' Clears the picked count to DBNull instead of zero, so later reads of fldProductPicked throw
    ''' until it is set again.
    ''' </summary>
    Public Sub SetfldProductPickedNull()
      Me(Me.m_dtProduct.fldProductPickedColumn) = System.Convert.DBNull
    End Sub

    Public Property fldProductLocationID() As Long
      Get
        Try
          ' An ID of 0 is a stored value, distinct from DBNull. Use IsfldProductLocationIDNull to
          ' tell a row with no location from one whose location ID is 0.
          Return CType(Me(Me.m_dtProduct.fldProductLocationIDColumn), Long)
        Catch e As InvalidCastException
          Throw New Data.StrongTypingException("The value for column 'fldProductLocationID' in table 'dtDataTable' is DBNull.", e)
        End Try
      End Get
      Set
        ' Stores the Long as given; nothing here checks that the ID refers to an existing
        ' location.
        Me(Me.m_dtProduct.fldProductLocationIDColumn) = Value
      End Set
    End Property

    ''' <summary>
    ''' Test this before reading fldProductLocationID whenever the row may have no location.
    ''' </summary>
    Public Function IsfldProductLocationIDNull() As Boolean
      Return Me.IsNull(Me.m_dtProduct.fldProductLocationIDColumn)
    End Function

    ''' <summary>
    ''' After this call IsfldProductLocationIDNull returns True.
    ''' </summary>
    Public Sub SetfldProductLocationIDNull()
      Me(Me.m_dtProduct.fldProductLocationIDColumn) = System.Convert.DBNull
    End Sub

    Public Property fldProductCustCode() As String
      Get
        Try
          ' In Visual Basic, CType from DBNull to String throws InvalidCastException. A missing
          ' code therefore surfaces as StrongTypingException, not as Nothing or an empty string.
          ' An empty string stored in the cell is returned as "", and the Is...Null test reports
          ' False for it.
          Return CType(Me(Me.m_dtProduct.fldProductCustCodeColumn), String)
        Catch e As InvalidCastException
          Throw New Data.StrongTypingException("The value for column 'fldProductCustCode' in table 'dtDataTable' is DBNull.", e)
        End Try
      End Get
      Set
        ' The string is stored without trimming or a length check here. If the column has a
        ' MaxLength, the DataRow applies it and rejects longer text.
        Me(Me.m_dtProduct.fldProductCustCodeColumn) = Value
      End Set
    End Property

    ''' <summary>
    ''' Distinguishes a missing customer code (True) from an empty one (False).
    ''' </summary>
    Public Function IsfldProductCustCodeNull() As Boolean
      Return Me.IsNull(Me.m_dtProduct.fldProductCustCodeColumn)
    End Function

    Public Sub SetfldProductCustCodeNull()
      Me(Me.m_dtProduct.fldProductCustCodeColumn) = System.Convert.DBNull
    End Sub

    Public Property fldProductNonInventory() As Boolean
      Get
        Try
          ' The flag has three states: True, False and DBNull. Only the first two can be read. A
          ' boxed nonzero number in the cell would convert to True and zero to False.
          Return CType(Me(Me.m_dtProduct.fldProductNonInventoryColumn), Boolean)
        Catch e As InvalidCastException
          Throw New Data.StrongTypingException("The value for column 'fldProductNonInventory' in table 'dtDataTable' is DBNull.", e)
        End Try
      End Get
      Set
        ' Setting False is different from calling SetfldProductNonInventoryNull: it stores a real
        ' False, and IsfldProductNonInventoryNull then reports False.
        Me(Me.m_dtProduct.fldProductNonInventoryColumn) = Value
      End Set
    End Property

    ''' <summary>
    ''' Check this before reading fldProductNonInventory; a DBNull flag makes that getter throw.
    ''' </summary>
    Public Function IsfldProductNonInventoryNull() As Boolean
      Return Me.IsNull(Me.m_dtProduct.fldProductNonInventoryColumn)
    End Function

    Public Sub SetfldProductNonInventoryNull()
      Me(Me.m_dtProduct.fldProductNonInventoryColumn) = System.Convert.DBNull
    End Sub

    Public Property fldProductPackets() As Decimal
      Get
        Try
          ' Decimal keeps fractional counts. Example: a stored 1.5 returns 1.5 with no rounding.
          Return CType(Me(Me.m_dtProduct.fldProductPacketsColumn), Decimal)
        Catch e As InvalidCastException
          Throw New Data.StrongTypingException("The value for column 'fldProductPackets' in table 'dtDataTable' is DBNull.", e)
        End Try
      End Get
      Set
        ' The setter accepts fractional and negative values alike; no check is made on either.
        Me(Me.m_dtProduct.fldProductPacketsColumn) = Value
      End Set
    End Property

    Public Function IsfldProductPacketsNull() As Boolean
      Return Me.IsNull(Me.m_dtProduct.fldProductPacketsColumn)
    End Function

    Public Sub SetfldProductPacketsNull()
      Me(Me.m_dtProduct.fldProductPacketsColumn) = System.Convert.DBNull
    End Sub

    ''' <summary>
    ''' fldProductPacked and fldProductPackedWeight are separate columns. Setting one does not
    ''' update or validate the other.
    ''' </summary>
    Public Property fldProductPacked() As Decimal
      Get
        Try
          Return CType(Me(Me.m_dtProduct.fldProductPackedColumn), Decimal)
        Catch e As InvalidCastException
          Throw New Data.StrongTypingException("The value for column 'fldProductPacked' in table 'dtDataTable' is DBNull.", e)
        End Try
      End Get
      Set
        ' The value is written straight through the row indexer; no packed-weight value is derived
        ' from it.
        Me(Me.m_dtProduct.fldProductPackedColumn) = Value
      End Set
    End Property

    Public Function IsfldProductPackedNull() As Boolean
      Return Me.IsNull(Me.m_dtProduct.fldProductPackedColumn)
    End Function

    Public Sub SetfldProductPackedNull()
      Me(Me.m_dtProduct.fldProductPackedColumn) = System.Convert.DBNull
    End Sub

    ''' <summary>
    ''' Returns the stored weight unchanged. Unit and scale come from whatever wrote the column,
    ''' since no conversion happens here.
    ''' </summary>
    Public Property fldProductPackedWeight() As Decimal
      Get
        Try
          Return CType(Me(Me.m_dtProduct.fldProductPackedWeightColumn), Decimal)
        Catch e As InvalidCastException
          Throw New Data.StrongTypingException("The value for column 'fldProductPackedWeight' in table 'dtDataTable' is DBNull.", e)
        End Try
      End Get
      Set
        Me(Me.m_dtProduct.fldProductPackedWeightColumn) = Value
      End Set
    End Property

    ''' <summary>
    ''' A stored weight of 0 reports False; only DBNull reports True.
    ''' </summary>
    Public Function IsfldProductPackedWeightNull() As Boolean
      Return Me.IsNull(Me.m_dtProduct.fldProductPackedWeightColumn)
    End Function

    Public Sub SetfldProductPackedWeightNull()
      Me(Me.m_dtProduct.fldProductPackedWeightColumn) = System.Convert.DBNull
    End Sub

    Public Property fldProductNutritionAllergens() As String
      Get
        Try
          ' Free text read as a String. A DBNull cell throws StrongTypingException, just as the
          ' other getters do.
          Return CType(Me(Me.m_dtProduct.fldProductNutritionAllergensColumn), String)
        Catch e As InvalidCastException
          Throw New Data.StrongTypingException("The value for column 'fldProductNutritionAllergens' in table 'dtDataTable' is DBNull.", e)
        End Try
      End Get
      Set
        ' The text is stored as passed, with no parsing or splitting of individual entries.
        Me(Me.m_dtProduct.fldProductNutritionAllergensColumn) = Value
      End Set
    End Property

    ''' <summary>
    ''' Check this before reading fldProductNutritionAllergens, so a row with no allergen text is
    ''' not mistaken for an error.
    ''' </summary>
    Public Function IsfldProductNutritionAllergensNull() As Boolean
      Return Me.IsNull(Me.m_dtProduct.fldProductNutritionAllergensColumn)
    End Function

    Public Sub SetfldProductNutritionAllergensNull()
      Me(Me.m_dtProduct.fldProductNutritionAllergensColumn) = System.Convert.DBNull
    End Sub

    Public Property fldProductNutritionIngredients() As String
      Get
        Try
          ' This getter is built the same way as the allergens getter. Only the message argument
          ' spans two lines.
          Return CType(Me(Me.m_dtProduct.fldProductNutritionIngredientsColumn), String)
        Catch e As InvalidCastException
          Throw New Data.StrongTypingException("The value for column 'fldProductNutritionIngredients' in table 'dtDataTable' is DBNull.",
                                               e)
        End Try
      End Get
      Set
        ' The ingredients text is stored as given; it is not checked against the allergen text.
        Me(Me.m_dtProduct.fldProductNutritionIngredientsColumn) = Value
      End Set
    End Property

    Public Function IsfldProductNutritionIngredientsNull() As Boolean
      Return Me.IsNull(Me.m_dtProduct.fldProductNutritionIngredientsColumn)
    End Function

    Public Sub SetfldProductNutritionIngredientsNull()
      Me(Me.m_dtProduct.fldProductNutritionIngredientsColumn) = System.Convert.DBNull
    End Sub

    ''' <summary>
    ''' Each nutrition figure is read independently as a Decimal. None is derived from another, and
    ''' DBNull in any one of them fails only its own getter.
    ''' </summary>
    Public Property fldProductNutritionPotassium() As Decimal
      Get
        Try
          Return CType(Me(Me.m_dtProduct.fldProductNutritionPotassiumColumn), Decimal)
        Catch e As InvalidCastException
          Throw New Data.StrongTypingException("The value for column 'fldProductNutritionPotassium' in table 'dtDataTable' is DBNull.", e)
        End Try
      End Get
      Set
        ' The setter stores the value as given. Scaling for serving size is left to any caller
        ' that combines it with fldProductNutritionSize.
        Me(Me.m_dtProduct.fldProductNutritionPotassiumColumn) = Value
      End Set
    End Property

    Public Function IsfldProductNutritionPotassiumNull() As Boolean
      Return Me.IsNull(Me.m_dtProduct.fldProductNutritionPotassiumColumn)
    End Function

    Public Sub SetfldProductNutritionPotassiumNull()
      Me(Me.m_dtProduct.fldProductNutritionPotassiumColumn) = System.Convert.DBNull
    End Sub

    Public Property fldProductNutritionSodium() As Decimal
      Get
        Try
          ' Returns the stored sodium value unchanged; a DBNull cell throws.
          Return CType(Me(Me.m_dtProduct.fldProductNutritionSodiumColumn), Decimal)
        Catch e As InvalidCastException
          Throw New Data.StrongTypingException("The value for column 'fldProductNutritionSodium' in table 'dtDataTable' is DBNull.", e)
        End Try
      End Get
      Set
        Me(Me.m_dtProduct.fldProductNutritionSodiumColumn) = Value
      End Set
    End Property

    Public Function IsfldProductNutritionSodiumNull() As Boolean
      Return Me.IsNull(Me.m_dtProduct.fldProductNutritionSodiumColumn)
    End Function

    Public Sub SetfldProductNutritionSodiumNull()
      Me(Me.m_dtProduct.fldProductNutritionSodiumColumn) = System.Convert.DBNull
    End Sub

    Public Property fldProductNutritionSugars() As Decimal
      Get
        Try
          ' The code does not compare sugars with fldProductNutritionCarbTotal, so sugars can be
          ' stored above the carbohydrate total.
          Return CType(Me(Me.m_dtProduct.fldProductNutritionSugarsColumn), Decimal)
        Catch e As InvalidCastException
          Throw New Data.StrongTypingException("The value for column 'fldProductNutritionSugars' in table 'dtDataTable' is DBNull.", e)
        End Try
      End Get
      Set
        Me(Me.m_dtProduct.fldProductNutritionSugarsColumn) = Value
      End Set
    End Property

    Public Function IsfldProductNutritionSugarsNull() As Boolean
      Return Me.IsNull(Me.m_dtProduct.fldProductNutritionSugarsColumn)
    End Function

    Public Sub SetfldProductNutritionSugarsNull()
      Me(Me.m_dtProduct.fldProductNutritionSugarsColumn) = System.Convert.DBNull
    End Sub

    Public Property fldProductNutritionCarbTotal() As Decimal
      Get
        Try
          ' The carbohydrate total is a stored column, not a sum computed from the other nutrition
          ' fields.
          Return CType(Me(Me.m_dtProduct.fldProductNutritionCarbTotalColumn), Decimal)
        Catch e As InvalidCastException
          Throw New Data.StrongTypingException("The value for column 'fldProductNutritionCarbTotal' in table 'dtDataTable' is DBNull.", e)
        End Try
      End Get
      Set
        Me(Me.m_dtProduct.fldProductNutritionCarbTotalColumn) = Value
      End Set
    End Property

    Public Function IsfldProductNutritionCarbTotalNull() As Boolean
      Return Me.IsNull(Me.m_dtProduct.fldProductNutritionCarbTotalColumn)
    End Function

    Public Sub SetfldProductNutritionCarbTotalNull()
      Me(Me.m_dtProduct.fldProductNutritionCarbTotalColumn) = System.Convert.DBNull
    End Sub

    Public Property fldProductNutritionFat() As Decimal
      Get
        Try
          ' fldProductNutritionFat and fldProductNutritionFatTotal are distinct columns, and
          ' neither is computed from the other.
          Return CType(Me(Me.m_dtProduct.fldProductNutritionFatColumn), Decimal)
        Catch e As InvalidCastException
          Throw New Data.StrongTypingException("The value for column 'fldProductNutritionFat' in table 'dtDataTable' is DBNull.", e)
        End Try
      End Get
      Set
        Me(Me.m_dtProduct.fldProductNutritionFatColumn) = Value
      End Set
    End Property

    Public Function IsfldProductNutritionFatNull() As Boolean
      Return Me.IsNull(Me.m_dtProduct.fldProductNutritionFatColumn)
    End Function

    Public Sub SetfldProductNutritionFatNull()
      Me(Me.m_dtProduct.fldProductNutritionFatColumn) = System.Convert.DBNull
    End Sub

    Public Property fldProductNutritionFatTotal() As Decimal
      Get
        Try
          ' Reads the stored fat total directly; it is not the sum of any other properties.
          Return CType(Me(Me.m_dtProduct.fldProductNutritionFatTotalColumn), Decimal)
        Catch e As InvalidCastException
          Throw New Data.StrongTypingException("The value for column 'fldProductNutritionFatTotal' in table 'dtDataTable' is DBNull.", e)
        End Try
      End Get
      Set
        Me(Me.m_dtProduct.fldProductNutritionFatTotalColumn) = Value
      End Set
    End Property

    Public Function IsfldProductNutritionFatTotalNull() As Boolean
      Return Me.IsNull(Me.m_dtProduct.fldProductNutritionFatTotalColumn)
    End Function

    Public Sub SetfldProductNutritionFatTotalNull()
      Me(Me.m_dtProduct.fldProductNutritionFatTotalColumn) = System.Convert.DBNull
    End Sub

    Public Property fldProductNutritionProtein() As Decimal
      Get
        Try
          ' Returns the stored protein value. A DBNull cell throws StrongTypingException.
          Return CType(Me(Me.m_dtProduct.fldProductNutritionProteinColumn), Decimal)
        Catch e As InvalidCastException
          Throw New Data.StrongTypingException("The value for column 'fldProductNutritionProtein' in table 'dtDataTable' is DBNull.", e)
        End Try
      End Get
      Set
        Me(Me.m_dtProduct.fldProductNutritionProteinColumn) = Value
      End Set
    End Property

    Public Function IsfldProductNutritionProteinNull() As Boolean
      Return Me.IsNull(Me.m_dtProduct.fldProductNutritionProteinColumn)
    End Function

    Public Sub SetfldProductNutritionProteinNull()
      Me(Me.m_dtProduct.fldProductNutritionProteinColumn) = System.Convert.DBNull
    End Sub

    Public Property fldProductNutritionEnergy() As Decimal
      Get
        Try
          ' The energy value is stored rather than calculated from the protein, fat and
          ' carbohydrate fields.
          Return CType(Me(Me.m_dtProduct.fldProductNutritionEnergyColumn), Decimal)
        Catch e As InvalidCastException
          Throw New Data.StrongTypingException("The value for column 'fldProductNutritionEnergy' in table 'dtDataTable' is DBNull.", e)
        End Try
      End Get
      Set
        Me(Me.m_dtProduct.fldProductNutritionEnergyColumn) = Value
      End Set
    End Property

    Public Function IsfldProductNutritionEnergyNull() As Boolean
      Return Me.IsNull(Me.m_dtProduct.fldProductNutritionEnergyColumn)
    End Function

    Public Sub SetfldProductNutritionEnergyNull()
      Me(Me.m_dtProduct.fldProductNutritionEnergyColumn) = System.Convert.DBNull
    End Sub

    Public Property fldProductNutritionSize() As Decimal
      Get
        Try
          ' Serving size is kept as a Decimal, so fractional sizes such as 12.5 round-trip
          ' exactly.
          Return CType(Me(Me.m_dtProduct.fldProductNutritionSizeColumn), Decimal)
        Catch e As InvalidCastException
          Throw New Data.StrongTypingException("The value for column 'fldProductNutritionSize' in table 'dtDataTable' is DBNull.", e)
        End Try
      End Get
      Set
        Me(Me.m_dtProduct.fldProductNutritionSizeColumn) = Value
      End Set
    End Property

    Public Function IsfldProductNutritionSizeNull() As Boolean
      Return Me.IsNull(Me.m_dtProduct.fldProductNutritionSizeColumn)
    End Function

    Public Sub SetfldProductNutritionSizeNull()
      Me(Me.m_dtProduct.fldProductNutritionSizeColumn) = System.Convert.DBNull
    End Sub

    Public Property fldProductNutritionServes() As Decimal
      Get
        Try
          ' The servings count is a Decimal, so a value such as 2.5 is kept. Nothing here
          ' multiplies it with fldProductNutritionSize.
          Return CType(Me(Me.m_dtProduct.fldProductNutritionServesColumn), Decimal)
        Catch e As InvalidCastException
          Throw New Data.StrongTypingException("The value for column 'fldProductNutritionServes' in table 'dtDataTable' is DBNull.", e)
        End Try
      End Get
      Set
        ' A zero here is stored as given. Code that divides by this value must guard against 0 and
        ' against DBNull.
        Me(Me.m_dtProduct.fldProductNutritionServesColumn) = Value
      End Set
    End Property

    Public Function IsfldProductNutritionServesNull() As Boolean
      Return Me.IsNull(Me.m_dtProduct.fldProductNutritionServesColumn)
    End Function

    Public Sub SetfldProductNutritionServesNull()
      Me(Me.m_dtProduct.fldProductNutritionServesColumn) = System.Convert.DBNull
    End Sub

    Public Property fldProductCategoryID() As Long
      Get
        Try
          ' As with the location ID, 0 is a stored value distinct from DBNull. Use
          ' IsfldProductCategoryIDNull to detect a product with no category.
          Return CType(Me(Me.m_dtProduct.fldProductCategoryIDColumn), Long)
        Catch e As InvalidCastException
          Throw New Data.StrongTypingException("The value for column 'fldProductCategoryID' in table 'dtDataTable' is DBNull.", e)
        End Try
      End Get
      Set
        ' Stores the Long as given; nothing here checks that the category exists.
        Me(Me.m_dtProduct.fldProductCategoryIDColumn) = Value
      End Set
    End Property

    Public Function IsfldProductCategoryIDNull() As Boolean
      Return Me.IsNull(Me.m_dtProduct.fldProductCategoryIDColumn)
    End Function

    Public Sub SetfldProductCategoryIDNull()
      Me(Me.m_dtProduct.fldProductCategoryIDColumn) = System.Convert.DBNull
    End Sub

    Public Property fldProductCustom1() As String
      Get
        Try
          ' The first of three general-purpose text columns. Each has its own null test and null
          ' setter, and they do not affect one another.
          Return CType(Me(Me.m_dtProduct.fldProductCustom1Column), String)
        Catch e As InvalidCastException
          Throw New Data.StrongTypingException("The value for column 'fldProductCustom1' in table 'dtDataTable' is DBNull.", e)
        End Try
      End Get
      Set
        Me(Me.m_dtProduct.fldProductCustom1Column) = Value
      End Set
    End Property

    Public Function IsfldProductCustom1Null() As Boolean
      Return Me.IsNull(Me.m_dtProduct.fldProductCustom1Column)
    End Function

    Public Sub SetfldProductCustom1Null()
      Me(Me.m_dtProduct.fldProductCustom1Column) = System.Convert.DBNull
    End Sub

    Public Property fldProductCustom2() As String
      Get
        Try
          ' Same String conversion as fldProductCustom1: a DBNull cell throws, and an empty string
          ' is returned as "".
          Return CType(Me(Me.m_dtProduct.fldProductCustom2Column), String)
        Catch e As InvalidCastException
          Throw New Data.StrongTypingException("The value for column 'fldProductCustom2' in table 'dtDataTable' is DBNull.", e)
        End Try
      End Get
      Set
        Me(Me.m_dtProduct.fldProductCustom2Column) = Value
      End Set
    End Property

    Public Function IsfldProductCustom2Null() As Boolean
      Return Me.IsNull(Me.m_dtProduct.fldProductCustom2Column)
    End Function

    Public Sub SetfldProductCustom2Null()
      Me(Me.m_dtProduct.fldProductCustom2Column) = System.Convert.DBNull
    End Sub

    Public Property fldProductCustom3() As String
      Get
        Try
          ' Returns the stored text of the third custom column; a DBNull cell throws
          ' StrongTypingException.
          Return CType(Me(Me.m_dtProduct.fldProductCustom3Column), String)
        Catch e As InvalidCastException
          Throw New Data.StrongTypingException("The value for column 'fldProductCustom3' in table 'dtDataTable' is DBNull.", e)
        End Try
      End Get
      Set
        Me(Me.m_dtProduct.fldProductCustom3Column) = Value
      End Set
    End Property

    Public Function IsfldProductCustom3Null() As Boolean
      Return Me.IsNull(Me.m_dtProduct.fldProductCustom3Column)
    End Function

    Public Sub SetfldProductCustom3Null()
      Me(Me.m_dtProduct.fldProductCustom3Column) = System.Convert.DBNull
    End Sub

    Public Property fldProductCustomText1() As String
      Get
        Try
          ' fldProductCustomText1 and fldProductCustomText2 are separate from the
          ' fldProductCustom1 to fldProductCustom3 columns, with their own null state.
          Return CType(Me(Me.m_dtProduct.fldProductCustomText1Column), String)
        Catch e As InvalidCastException
          Throw New Data.StrongTypingException("The value for column 'fldProductCustomText1' in table 'dtDataTable' is DBNull.", e)
        End Try
      End Get
      Set
        Me(Me.m_dtProduct.fldProductCustomText1Column) = Value
      End Set
    End Property

    Public Function IsfldProductCustomText1Null() As Boolean
      Return Me.IsNull(Me.m_dtProduct.fldProductCustomText1Column)
    End Function

    Public Sub SetfldProductCustomText1Null()
      Me(Me.m_dtProduct.fldProductCustomText1Column) = System.Convert.DBNull
    End Sub

    Public Property fldProductCustomText2() As String
      Get
        Try
          ' Reads the second custom text column. A DBNull cell throws, so check
          ' IsfldProductCustomText2Null first.
          Return CType(Me(Me.m_dtProduct.fldProductCustomText2Column), String)
        Catch e As InvalidCastException
          Throw New Data.StrongTypingException("The value for column 'fldProductCustomText2' in table 'dtDataTable' is DBNull.", e)
        End Try
      End Get
      Set
        Me(Me.m_dtProduct.fldProductCustomText2Column) = Value
      End Set
    End Property

    Public Function IsfldProductCustomText2Null() As Boolean
      Return Me.IsNull(Me.m_dtProduct.fldProductCustomText2Column)
    End Function

    Public Sub SetfldProductCustomText2Null()
      Me(Me.m_dtProduct.fldProductCustomText2Column) = System.Convert.DBNull
    End Sub

    Public Property fldProductRetailReadyPackage() As String
      Get
        Try
          ' Read as a String, not a Boolean flag, so any text stored in the column comes back
          ' unchanged.
          Return CType(Me(Me.m_dtProduct.fldProductRetailReadyPackageColumn), String)
        Catch e As InvalidCastException
          Throw New Data.StrongTypingException("The value for column 'fldProductRetailReadyPackage' in table 'dtDataTable' is DBNull.", e)
        End Try
      End Get
      Set
        Me(Me.m_dtProduct.fldProductRetailReadyPackageColumn) = Value
      End Set
    End Property

    Public Function IsfldProductRetailReadyPackageNull() As Boolean
      Return Me.IsNull(Me.m_dtProduct.fldProductRetailReadyPackageColumn)
    End Function

    Public Sub SetfldProductRetailReadyPackageNull()
      Me(Me.m_dtProduct.fldProductRetailReadyPackageColumn) = System.Convert.DBNull
    End Sub

    Public Property fldPriceRetailCost() As Decimal
      Get
        Try
          ' The cost is a Decimal and is not compared with the retail prices; nothing prevents a
          ' price below cost.
          Return CType(Me(Me.m_dtProduct.fldPriceRetailCostColumn), Decimal)
        Catch e As InvalidCastException
          Throw New Data.StrongTypingException("The value for column 'fldPriceRetailCost' in table 'dtDataTable' is DBNull.", e)
        End Try
      End Get
      Set
        Me(Me.m_dtProduct.fldPriceRetailCostColumn) = Value
      End Set
    End Property

    Public Function IsfldPriceRetailCostNull() As Boolean
      Return Me.IsNull(Me.m_dtProduct.fldPriceRetailCostColumn)
    End Function

    Public Sub SetfldPriceRetailCostNull()
      Me(Me.m_dtProduct.fldPriceRetailCostColumn) = System.Convert.DBNull
    End Sub

    Public Property fldPriceRetailPrice1() As Decimal
      Get
        Try
          ' The three retail price columns are independent Decimals, and no price is derived from
          ' another or from fldPriceRetailCost.
          Return CType(Me(Me.m_dtProduct.fldPriceRetailPrice1Column), Decimal)
        Catch e As InvalidCastException
          Throw New Data.StrongTypingException("The value for column 'fldPriceRetailPrice1' in table 'dtDataTable' is DBNull.", e)
        End Try
      End Get
      Set
        ' Stores the price as given. The column's scale, if it has one, is applied by the DataRow,
        ' not by this setter.
        Me(Me.m_dtProduct.fldPriceRetailPrice1Column) = Value
      End Set
    End Property

    Public Function IsfldPriceRetailPrice1Null() As Boolean
      Return Me.IsNull(Me.m_dtProduct.fldPriceRetailPrice1Column)
    End Function

    Public Sub SetfldPriceRetailPrice1Null()
      Me(Me.m_dtProduct.fldPriceRetailPrice1Column) = System.Convert.DBNull
    End Sub

    Public Property fldPriceRetailPrice2() As Decimal
      Get
        Try
          ' Returns the second stored price unchanged; a DBNull cell throws StrongTypingException.
          Return CType(Me(Me.m_dtProduct.fldPriceRetailPrice2Column), Decimal)
        Catch e As InvalidCastException
          Throw New Data.StrongTypingException("The value for column 'fldPriceRetailPrice2' in table 'dtDataTable' is DBNull.", e)
        End Try
      End Get
      Set
        Me(Me.m_dtProduct.fldPriceRetailPrice2Column) = Value
      End Set
    End Property

    Public Function IsfldPriceRetailPrice2Null() As Boolean
      Return Me.IsNull(Me.m_dtProduct.fldPriceRetailPrice2Column)
    End Function

    Public Sub SetfldPriceRetailPrice2Null()
      Me(Me.m_dtProduct.fldPriceRetailPrice2Column) = System.Convert.DBNull
    End Sub

    Public Property fldPriceRetailPrice3() As Decimal
      Get
        Try
          ' Reads the third price level. Like every getter here, it throws StrongTypingException
          ' when the cell holds DBNull.
          Return CType(Me(Me.m_dtProduct.fldPriceRetailPrice3Column), Decimal)
        Catch e As InvalidCastException
          Throw New Data.StrongTypingException("The value for column 'fldPriceRetailPrice3' in table 'dtDataTable' is DBNull.", e)
        End Try
      End Get
      Set
        ' The Decimal is boxed and written through the row indexer, replacing any DBNull in the
        ' column.
        Me(Me.m_dtProduct.fldPriceRetailPrice3Column) = Value
      End Set
    End Property
  End Class
End Class
