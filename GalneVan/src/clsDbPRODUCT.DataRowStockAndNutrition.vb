' Exposes each product column of a row as a typed property, covering stock levels, picking,
' location, category, custom text, packing, retail cost and nutrition values. Every property reads
' its cell through the DataColumn object held by the row's m_dtPRODUCT table and converts it with
' the matching VB conversion function. Every setter writes the value straight back into that same
' cell. Each column also has an Is...Null check and a Set...Null method, and callers must test the
' check before reading, because a DBNull cell makes the getter throw StrongTypingException rather
' than return a default. The state lives in the DataRow cells; these members declare no fields of
' their own.
Partial Public NotInheritable Class clsDbPRODUCT
#Region "Class Inner Classes"

    Partial Public Class clsDrPRODUCT
        Inherits DataRow

        ''' <summary>
        ''' String view of the level-days column. An empty string is a real value and makes
        ''' IsfldProductLevelDaysNull return False, so only a DBNull cell counts as missing.
        ''' </summary>
        Public Property fldProductLevelDays() As String
            Get
                ' The read goes through the row's current version, and the cell is found by
                ' DataColumn object rather than by column name.
                Try
                    ' CStr on DBNull.Value raises InvalidCastException, and that is the failure
                    ' the Catch turns into a typed error. Other exceptions from the indexer, such
                    ' as DeletedRowInaccessibleException when the row has been deleted, pass
                    ' through unwrapped.
                    Return CStr(Me(Me.m_dtPRODUCT.fldProductLevelDaysColumn))
                Catch e As InvalidCastException
                    ' The original cast failure is kept as the inner exception, so a caller can
                    ' still inspect it. The message text is fixed and carries no row-specific
                    ' detail.
                    Throw New StrongTypingException("The value for column 'fldProductLevelDays' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                ' Assigning through the indexer lets the DataColumn convert the value to its own
                ' data type and raises the table's ColumnChanging and ColumnChanged events.
                ' Between BeginEdit and EndEdit the value stays proposed until EndEdit.
                Me(Me.m_dtPRODUCT.fldProductLevelDaysColumn) = Value
            End Set
        End Property
        ''' <summary>
        ''' This is the non-throwing way to find out whether fldProductLevelDays can be read, so
        ''' call it before the getter whenever the cell may be empty.
        ''' </summary>
        Public Function IsfldProductLevelDaysNull() As Boolean
            ' DataRow.IsNull checks the current version for DBNull, so it returns True right after
            ' SetfldProductLevelDaysNull, even before AcceptChanges.
            Return IsNull(Me.m_dtPRODUCT.fldProductLevelDaysColumn)
        End Function
        ''' <summary>
        ''' Clears the value by storing DBNull rather than an empty string. Afterwards
        ''' IsfldProductLevelDaysNull returns True and the getter throws.
        ''' </summary>
        Public Sub SetfldProductLevelDaysNull()
            ' If the column does not allow nulls, the DataColumn rejects this assignment with
            ' NoNullAllowedException.
            Me(Me.m_dtPRODUCT.fldProductLevelDaysColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' The setter stores whatever Decimal it is given. No relation between this value and
        ''' fldProductMinLevel2 is checked here.
        ''' </summary>
        Public Property fldProductMaxLevel() As Decimal
            Get
                Try
                    ' CDec keeps full Decimal precision, so a stored Decimal 12.375 comes back as
                    ' 12.375 with no rounding. A DBNull cell fails the cast and ends up in the
                    ' Catch.
                    Return CDec(Me(Me.m_dtPRODUCT.fldProductMaxLevelColumn))
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductMaxLevel' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Decimal)
                ' The boxed Decimal is converted by the column to its data type. A value that type
                ' cannot hold raises an exception from the row, not from this property.
                Me(Me.m_dtPRODUCT.fldProductMaxLevelColumn) = Value
            End Set
        End Property
        Public Function IsfldProductMaxLevelNull() As Boolean
            Return IsNull(Me.m_dtPRODUCT.fldProductMaxLevelColumn)
        End Function
        ''' <summary>
        ''' Use this instead of assigning 0, because 0 is a real level and IsfldProductMaxLevelNull
        ''' would then report False.
        ''' </summary>
        Public Sub SetfldProductMaxLevelNull()
            Me(Me.m_dtPRODUCT.fldProductMaxLevelColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Read and written the same way as fldProductMaxLevel. Writing one of the two leaves the
        ''' other cell unchanged.
        ''' </summary>
        Public Property fldProductMinLevel2() As Decimal
            Get
                Try
                    Return CDec(Me(Me.m_dtPRODUCT.fldProductMinLevel2Column))
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductMinLevel2' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Decimal)
                Me(Me.m_dtPRODUCT.fldProductMinLevel2Column) = Value
            End Set
        End Property
        ''' <summary>
        ''' Missing and zero are different here: a cell holding 0 makes this return False.
        ''' </summary>
        Public Function IsfldProductMinLevel2Null() As Boolean
            Return IsNull(Me.m_dtPRODUCT.fldProductMinLevel2Column)
        End Function
        Public Sub SetfldProductMinLevel2Null()
            Me(Me.m_dtPRODUCT.fldProductMinLevel2Column) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' A DBNull cell does not read as False; the getter throws instead. A three-state check
        ''' therefore calls IsfldProductCounterNull first and reads the Boolean only when it returns
        ''' False.
        ''' </summary>
        Public Property fldProductCounter() As Boolean
            Get
                Try
                    ' If the cell holds a number, CBool maps a stored 1 to True and 0 to False. A
                    ' DBNull cell raises InvalidCastException, which is wrapped below.
                    Return CBool(Me(Me.m_dtPRODUCT.fldProductCounterColumn))
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductCounter' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Boolean)
                ' The Boolean is boxed as given. Writing False stores a value, so
                ' IsfldProductCounterNull then returns False.
                Me(Me.m_dtPRODUCT.fldProductCounterColumn) = Value
            End Set
        End Property
        Public Function IsfldProductCounterNull() As Boolean
            Return IsNull(Me.m_dtPRODUCT.fldProductCounterColumn)
        End Function
        ''' <summary>
        ''' After this call the cell holds neither True nor False, and only IsfldProductCounterNull
        ''' can tell.
        ''' </summary>
        Public Sub SetfldProductCounterNull()
            Me(Me.m_dtPRODUCT.fldProductCounterColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Integer count of shelf size. Zero is a stored value, and only DBNull counts as missing.
        ''' </summary>
        Public Property fldProductShelfSize() As Integer
            Get
                Try
                    ' CInt rounds a fractional stored value to the nearest even integer, so 2.5
                    ' gives 2 and 3.5 gives 4. A value outside the Integer range raises
                    ' OverflowException, which the Catch does not wrap.
                    Return CInt(Me(Me.m_dtPRODUCT.fldProductShelfSizeColumn))
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductShelfSize' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Integer)
                ' The Integer is boxed and converted to the column's type by the DataColumn on
                ' assignment.
                Me(Me.m_dtPRODUCT.fldProductShelfSizeColumn) = Value
            End Set
        End Property
        Public Function IsfldProductShelfSizeNull() As Boolean
            Return IsNull(Me.m_dtPRODUCT.fldProductShelfSizeColumn)
        End Function
        Public Sub SetfldProductShelfSizeNull()
            Me(Me.m_dtPRODUCT.fldProductShelfSizeColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Follows the same conversion rules as fldProductShelfSize, including rounding by CInt and
        ''' an unwrapped OverflowException.
        ''' </summary>
        Public Property fldProductPicked() As Integer
            Get
                Try
                    Return CInt(Me(Me.m_dtPRODUCT.fldProductPickedColumn))
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductPicked' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Integer)
                Me(Me.m_dtPRODUCT.fldProductPickedColumn) = Value
            End Set
        End Property
        Public Function IsfldProductPickedNull() As Boolean
            Return IsNull(Me.m_dtPRODUCT.fldProductPickedColumn)
        End Function
        Public Sub SetfldProductPickedNull()
            Me(Me.m_dtPRODUCT.fldProductPickedColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' A location of 0 is still a value. Test for an unset location with
        ''' IsfldProductLocationIDNull rather than by comparing with 0.
        ''' </summary>
        Public Property fldProductLocationID() As Long
            Get
                Try
                    ' CLng widens Int32 or Int64 cells without loss. A stored fractional number
                    ' would be rounded to the nearest even whole number, so 7.5 gives 8.
                    Return CLng(Me(Me.m_dtPRODUCT.fldProductLocationIDColumn))
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductLocationID' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Long)
                Me(Me.m_dtPRODUCT.fldProductLocationIDColumn) = Value
            End Set
        End Property
        Public Function IsfldProductLocationIDNull() As Boolean
            Return IsNull(Me.m_dtPRODUCT.fldProductLocationIDColumn)
        End Function
        ''' <summary>
        ''' Leaves the row in place but with no location ID, so later reads of fldProductLocationID
        ''' throw until a value is set again.
        ''' </summary>
        Public Sub SetfldProductLocationIDNull()
            Me(Me.m_dtPRODUCT.fldProductLocationIDColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Text read and written unchanged. The getter does no trimming or case change, so " A1"
        ''' and "A1" stay distinct values.
        ''' </summary>
        Public Property fldProductCustCode() As String
            Get
                Try
                    Return CStr(Me(Me.m_dtPRODUCT.fldProductCustCodeColumn))
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductCustCode' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                ' To mark the code as missing, call SetfldProductCustCodeNull rather than
                ' assigning an empty string, since an empty string counts as present.
                Me(Me.m_dtPRODUCT.fldProductCustCodeColumn) = Value
            End Set
        End Property
        Public Function IsfldProductCustCodeNull() As Boolean
            Return IsNull(Me.m_dtPRODUCT.fldProductCustCodeColumn)
        End Function
        Public Sub SetfldProductCustCodeNull()
            Me(Me.m_dtPRODUCT.fldProductCustCodeColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Because the property is Decimal, a fractional count survives: 1.5 packets stays 1.5
        ''' rather than being rounded as the Integer properties are.
        ''' </summary>
        Public Property fldProductPackets() As Decimal
            Get
                Try
                    ' CDec returns the cell as Decimal. A DBNull cell is turned into
                    ' StrongTypingException by the Catch.
                    Return CDec(Me(Me.m_dtPRODUCT.fldProductPacketsColumn))
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductPackets' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Decimal)
                Me(Me.m_dtPRODUCT.fldProductPacketsColumn) = Value
            End Set
        End Property
        Public Function IsfldProductPacketsNull() As Boolean
            Return IsNull(Me.m_dtPRODUCT.fldProductPacketsColumn)
        End Function
        Public Sub SetfldProductPacketsNull()
            Me(Me.m_dtPRODUCT.fldProductPacketsColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Independent of fldProductPackets and fldProductPackedWeight. Setting one of these does
        ''' not recompute the others.
        ''' </summary>
        Public Property fldProductPacked() As Decimal
            Get
                Try
                    Return CDec(Me(Me.m_dtPRODUCT.fldProductPackedColumn))
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductPacked' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Decimal)
                Me(Me.m_dtPRODUCT.fldProductPackedColumn) = Value
            End Set
        End Property
        Public Function IsfldProductPackedNull() As Boolean
            Return IsNull(Me.m_dtPRODUCT.fldProductPackedColumn)
        End Function
        Public Sub SetfldProductPackedNull()
            Me(Me.m_dtPRODUCT.fldProductPackedColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Free-text allergen list, stored and returned as a single string with no parsing or
        ''' splitting here.
        ''' </summary>
        Public Property fldProductNutritionAllergens() As String
            Get
                Try
                    Return CStr(Me(Me.m_dtPRODUCT.fldProductNutritionAllergensColumn))
                Catch e As InvalidCastException
                    ' The message literal is split with & only to keep the source line short.
                    ' StrongTypingException receives one continuous string.
                    Throw New StrongTypingException("The value for column 'fldProductNutritionAllergens' in table 'dtDataTable' is DBNu" & _
                            "ll.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                ' The whole string replaces the previous text; nothing is appended or merged.
                Me(Me.m_dtPRODUCT.fldProductNutritionAllergensColumn) = Value
            End Set
        End Property
        Public Function IsfldProductNutritionAllergensNull() As Boolean
            Return IsNull(Me.m_dtPRODUCT.fldProductNutritionAllergensColumn)
        End Function
        Public Sub SetfldProductNutritionAllergensNull()
            Me(Me.m_dtPRODUCT.fldProductNutritionAllergensColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Like fldProductNutritionAllergens, the ingredient text is a single opaque string, and an
        ''' empty string differs from null.
        ''' </summary>
        Public Property fldProductNutritionIngredients() As String
            Get
                Try
                    Return CStr(Me(Me.m_dtPRODUCT.fldProductNutritionIngredientsColumn))
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductNutritionIngredients' in table 'dtDataTable' is DB" & _
                            "Null.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.m_dtPRODUCT.fldProductNutritionIngredientsColumn) = Value
            End Set
        End Property
        Public Function IsfldProductNutritionIngredientsNull() As Boolean
            Return IsNull(Me.m_dtPRODUCT.fldProductNutritionIngredientsColumn)
        End Function
        Public Sub SetfldProductNutritionIngredientsNull()
            Me(Me.m_dtPRODUCT.fldProductNutritionIngredientsColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Each nutrition property maps to its own cell. Setting one never updates another, so
        ''' fldProductNutritionCarbTotal is not recomputed from fldProductNutritionSugars.
        ''' </summary>
        Public Property fldProductNutritionPotassium() As Decimal
            Get
                Try
                    ' Returned at full Decimal precision. Callers that display it do their own
                    ' rounding.
                    Return CDec(Me(Me.m_dtPRODUCT.fldProductNutritionPotassiumColumn))
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductNutritionPotassium' in table 'dtDataTable' is DBNul" & _
                            "l.", e)
                End Try
            End Get
            Set(ByVal Value As Decimal)
                Me(Me.m_dtPRODUCT.fldProductNutritionPotassiumColumn) = Value
            End Set
        End Property
        Public Function IsfldProductNutritionPotassiumNull() As Boolean
            Return IsNull(Me.m_dtPRODUCT.fldProductNutritionPotassiumColumn)
        End Function
        Public Sub SetfldProductNutritionPotassiumNull()
            Me(Me.m_dtPRODUCT.fldProductNutritionPotassiumColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Same Decimal pattern as the other nutrition values. 0 means a stored zero and DBNull
        ''' means unknown.
        ''' </summary>
        Public Property fldProductNutritionSodium() As Decimal
            Get
                Try
                    Return CDec(Me(Me.m_dtPRODUCT.fldProductNutritionSodiumColumn))
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductNutritionSodium' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Decimal)
                Me(Me.m_dtPRODUCT.fldProductNutritionSodiumColumn) = Value
            End Set
        End Property
        Public Function IsfldProductNutritionSodiumNull() As Boolean
            Return IsNull(Me.m_dtPRODUCT.fldProductNutritionSodiumColumn)
        End Function
        Public Sub SetfldProductNutritionSodiumNull()
            Me(Me.m_dtPRODUCT.fldProductNutritionSodiumColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Stored on its own. The property does not check that sugars stay at or below
        ''' fldProductNutritionCarbTotal.
        ''' </summary>
        Public Property fldProductNutritionSugars() As Decimal
            Get
                Try
                    Return CDec(Me(Me.m_dtPRODUCT.fldProductNutritionSugarsColumn))
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductNutritionSugars' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Decimal)
                Me(Me.m_dtPRODUCT.fldProductNutritionSugarsColumn) = Value
            End Set
        End Property
        Public Function IsfldProductNutritionSugarsNull() As Boolean
            Return IsNull(Me.m_dtPRODUCT.fldProductNutritionSugarsColumn)
        End Function
        Public Sub SetfldProductNutritionSugarsNull()
            Me(Me.m_dtPRODUCT.fldProductNutritionSugarsColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Any sum of parts must be computed by the caller, because this getter only converts the
        ''' stored cell.
        ''' </summary>
        Public Property fldProductNutritionCarbTotal() As Decimal
            Get
                Try
                    Return CDec(Me(Me.m_dtPRODUCT.fldProductNutritionCarbTotalColumn))
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductNutritionCarbTotal' in table 'dtDataTable' is DBNul" & _
                            "l.", e)
                End Try
            End Get
            Set(ByVal Value As Decimal)
                Me(Me.m_dtPRODUCT.fldProductNutritionCarbTotalColumn) = Value
            End Set
        End Property
        Public Function IsfldProductNutritionCarbTotalNull() As Boolean
            Return IsNull(Me.m_dtPRODUCT.fldProductNutritionCarbTotalColumn)
        End Function
        Public Sub SetfldProductNutritionCarbTotalNull()
            Me(Me.m_dtPRODUCT.fldProductNutritionCarbTotalColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Separate from fldProductNutritionFatTotal. Writing either column leaves the other
        ''' unchanged.
        ''' </summary>
        Public Property fldProductNutritionFat() As Decimal
            Get
                Try
                    Return CDec(Me(Me.m_dtPRODUCT.fldProductNutritionFatColumn))
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductNutritionFat' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Decimal)
                Me(Me.m_dtPRODUCT.fldProductNutritionFatColumn) = Value
            End Set
        End Property
        Public Function IsfldProductNutritionFatNull() As Boolean
            Return IsNull(Me.m_dtPRODUCT.fldProductNutritionFatColumn)
        End Function
        Public Sub SetfldProductNutritionFatNull()
            Me(Me.m_dtPRODUCT.fldProductNutritionFatColumn) = Convert.DBNull
        End Sub

        Public Property fldProductNutritionProtein() As Decimal
            Get
                Try
                    Return CDec(Me(Me.m_dtPRODUCT.fldProductNutritionProteinColumn))
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductNutritionProtein' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Decimal)
                Me(Me.m_dtPRODUCT.fldProductNutritionProteinColumn) = Value
            End Set
        End Property
        Public Function IsfldProductNutritionProteinNull() As Boolean
            Return IsNull(Me.m_dtPRODUCT.fldProductNutritionProteinColumn)
        End Function
        Public Sub SetfldProductNutritionProteinNull()
            Me(Me.m_dtPRODUCT.fldProductNutritionProteinColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Read with CDec like the other nutrition values. A DBNull energy cell throws rather than
        ''' reading as 0.
        ''' </summary>
        Public Property fldProductNutritionEnergy() As Decimal
            Get
                Try
                    Return CDec(Me(Me.m_dtPRODUCT.fldProductNutritionEnergyColumn))
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductNutritionEnergy' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Decimal)
                Me(Me.m_dtPRODUCT.fldProductNutritionEnergyColumn) = Value
            End Set
        End Property
        Public Function IsfldProductNutritionEnergyNull() As Boolean
            Return IsNull(Me.m_dtPRODUCT.fldProductNutritionEnergyColumn)
        End Function
        Public Sub SetfldProductNutritionEnergyNull()
            Me(Me.m_dtPRODUCT.fldProductNutritionEnergyColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Nothing in this row scales the other nutrition values by this size; they are returned
        ''' exactly as stored.
        ''' </summary>
        Public Property fldProductNutritionSize() As Decimal
            Get
                Try
                    Return CDec(Me(Me.m_dtPRODUCT.fldProductNutritionSizeColumn))
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductNutritionSize' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Decimal)
                Me(Me.m_dtPRODUCT.fldProductNutritionSizeColumn) = Value
            End Set
        End Property
        Public Function IsfldProductNutritionSizeNull() As Boolean
            Return IsNull(Me.m_dtPRODUCT.fldProductNutritionSizeColumn)
        End Function
        Public Sub SetfldProductNutritionSizeNull()
            Me(Me.m_dtPRODUCT.fldProductNutritionSizeColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Being Decimal, a value such as 2.5 serves is stored and returned as given, with no
        ''' rounding to whole servings.
        ''' </summary>
        Public Property fldProductNutritionServes() As Decimal
            Get
                Try
                    Return CDec(Me(Me.m_dtPRODUCT.fldProductNutritionServesColumn))
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductNutritionServes' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Decimal)
                Me(Me.m_dtPRODUCT.fldProductNutritionServesColumn) = Value
            End Set
        End Property
        Public Function IsfldProductNutritionServesNull() As Boolean
            Return IsNull(Me.m_dtPRODUCT.fldProductNutritionServesColumn)
        End Function
        Public Sub SetfldProductNutritionServesNull()
            Me(Me.m_dtPRODUCT.fldProductNutritionServesColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Category reference as Long. As with fldProductLocationID, an unset category must be
        ''' detected with IsfldProductCategoryIDNull, because 0 is an ordinary value.
        ''' </summary>
        Public Property fldProductCategoryID() As Long
            Get
                Try
                    ' CLng on DBNull raises InvalidCastException, which is wrapped with this
                    ' column's name in the message.
                    Return CLng(Me(Me.m_dtPRODUCT.fldProductCategoryIDColumn))
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductCategoryID' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Long)
                Me(Me.m_dtPRODUCT.fldProductCategoryIDColumn) = Value
            End Set
        End Property
        Public Function IsfldProductCategoryIDNull() As Boolean
            Return IsNull(Me.m_dtPRODUCT.fldProductCategoryIDColumn)
        End Function
        Public Sub SetfldProductCategoryIDNull()
            Me(Me.m_dtPRODUCT.fldProductCategoryIDColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Its own cell, distinct from fldProductNutritionFat, and not derived from it by any code
        ''' here.
        ''' </summary>
        Public Property fldProductNutritionFatTotal() As Decimal
            Get
                Try
                    Return CDec(Me(Me.m_dtPRODUCT.fldProductNutritionFatTotalColumn))
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductNutritionFatTotal' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Decimal)
                Me(Me.m_dtPRODUCT.fldProductNutritionFatTotalColumn) = Value
            End Set
        End Property
        Public Function IsfldProductNutritionFatTotalNull() As Boolean
            Return IsNull(Me.m_dtPRODUCT.fldProductNutritionFatTotalColumn)
        End Function
        Public Sub SetfldProductNutritionFatTotalNull()
            Me(Me.m_dtPRODUCT.fldProductNutritionFatTotalColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' The five custom string columns (Custom1 to Custom3, CustomText1 and CustomText2) follow
        ''' identical rules. Each is independent text, and an empty string counts as present.
        ''' </summary>
        Public Property fldProductCustom3() As String
            Get
                Try
                    ' CStr returns the stored text unchanged. Only DBNull leads to
                    ' StrongTypingException.
                    Return CStr(Me(Me.m_dtPRODUCT.fldProductCustom3Column))
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductCustom3' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.m_dtPRODUCT.fldProductCustom3Column) = Value
            End Set
        End Property
        Public Function IsfldProductCustom3Null() As Boolean
            Return IsNull(Me.m_dtPRODUCT.fldProductCustom3Column)
        End Function
        Public Sub SetfldProductCustom3Null()
            Me(Me.m_dtPRODUCT.fldProductCustom3Column) = Convert.DBNull
        End Sub

        Public Property fldProductCustom2() As String
            Get
                Try
                    Return CStr(Me(Me.m_dtPRODUCT.fldProductCustom2Column))
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductCustom2' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.m_dtPRODUCT.fldProductCustom2Column) = Value
            End Set
        End Property
        Public Function IsfldProductCustom2Null() As Boolean
            Return IsNull(Me.m_dtPRODUCT.fldProductCustom2Column)
        End Function
        Public Sub SetfldProductCustom2Null()
            Me(Me.m_dtPRODUCT.fldProductCustom2Column) = Convert.DBNull
        End Sub

        Public Property fldProductCustom1() As String
            Get
                Try
                    Return CStr(Me(Me.m_dtPRODUCT.fldProductCustom1Column))
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductCustom1' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.m_dtPRODUCT.fldProductCustom1Column) = Value
            End Set
        End Property
        Public Function IsfldProductCustom1Null() As Boolean
            Return IsNull(Me.m_dtPRODUCT.fldProductCustom1Column)
        End Function
        Public Sub SetfldProductCustom1Null()
            Me(Me.m_dtPRODUCT.fldProductCustom1Column) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Same rules as the numbered custom columns. Writing it touches no other custom field.
        ''' </summary>
        Public Property fldProductCustomText2() As String
            Get
                Try
                    Return CStr(Me(Me.m_dtPRODUCT.fldProductCustomText2Column))
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductCustomText2' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.m_dtPRODUCT.fldProductCustomText2Column) = Value
            End Set
        End Property
        Public Function IsfldProductCustomText2Null() As Boolean
            Return IsNull(Me.m_dtPRODUCT.fldProductCustomText2Column)
        End Function
        Public Sub SetfldProductCustomText2Null()
            Me(Me.m_dtPRODUCT.fldProductCustomText2Column) = Convert.DBNull
        End Sub

        Public Property fldProductCustomText1() As String
            Get
                Try
                    Return CStr(Me(Me.m_dtPRODUCT.fldProductCustomText1Column))
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductCustomText1' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me(Me.m_dtPRODUCT.fldProductCustomText1Column) = Value
            End Set
        End Property
        Public Function IsfldProductCustomText1Null() As Boolean
            Return IsNull(Me.m_dtPRODUCT.fldProductCustomText1Column)
        End Function
        Public Sub SetfldProductCustomText1Null()
            Me(Me.m_dtPRODUCT.fldProductCustomText1Column) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Decimal weight, separate from the fldProductPacked count. The property neither
        ''' multiplies nor divides one by the other.
        ''' </summary>
        Public Property fldProductPackedWeight() As Decimal
            Get
                Try
                    Return CDec(Me(Me.m_dtPRODUCT.fldProductPackedWeightColumn))
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductPackedWeight' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Decimal)
                Me(Me.m_dtPRODUCT.fldProductPackedWeightColumn) = Value
            End Set
        End Property
        Public Function IsfldProductPackedWeightNull() As Boolean
            Return IsNull(Me.m_dtPRODUCT.fldProductPackedWeightColumn)
        End Function
        Public Sub SetfldProductPackedWeightNull()
            Me(Me.m_dtPRODUCT.fldProductPackedWeightColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Decimal keeps money exact in base ten, so 0.1 plus 0.2 held as Decimal sums to exactly
        ''' 0.3.
        ''' </summary>
        Public Property fldPriceRetailCost() As Decimal
            Get
                Try
                    ' A DBNull price throws rather than reading as 0. Test
                    ' IsfldPriceRetailCostNull before using the value in any total.
                    Return CDec(Me(Me.m_dtPRODUCT.fldPriceRetailCostColumn))
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldPriceRetailCost' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Decimal)
                Me(Me.m_dtPRODUCT.fldPriceRetailCostColumn) = Value
            End Set
        End Property
        Public Function IsfldPriceRetailCostNull() As Boolean
            Return IsNull(Me.m_dtPRODUCT.fldPriceRetailCostColumn)
        End Function
        Public Sub SetfldPriceRetailCostNull()
            ' After this call the price reads as missing, unlike a stored 0, which
            ' IsfldPriceRetailCostNull reports as present.
            Me(Me.m_dtPRODUCT.fldPriceRetailCostColumn) = Convert.DBNull
        End Sub

    End Class

#End Region
End Class
