' Exposes one product record of a typed DataTable as strongly typed properties, each reading or
' writing a single column through the DataRow indexer. The row caches its owning table, cast to
' clsDtProduct, when it is constructed. Every accessor then uses that table's column objects as
' keys, so all reads and writes depend on the table exposing those columns. Getters wrapped in Try
' turn a failed cast into a StrongTypingException, and all of them except fldProductCounter come
' with an Is...Null test and a Set...Null writer that callers use to check or clear a missing
' value. The other properties convert whatever the column holds without that guard.
Partial Public NotInheritable Class clsDbProduct
    Partial Public Class clsDrProduct
        Inherits DataRow

        ''' <summary>
        ''' Typed reference to the owning table, set once in the constructor and never reassigned.
        ''' Every property and null helper below takes its DataColumn from here instead of looking
        ''' the column up by name.
        ''' </summary>
        Private m_dtProduct As clsDbProduct.clsDtProduct

        ''' <summary>
        ''' DataRowBuilder cannot be created by user code, so instances of this row type only come
        ''' into being through their table, for example through NewRow or when data is loaded.
        ''' Friend keeps the constructor out of reach of other assemblies as well.
        ''' </summary>
        Friend Sub New(ByVal rb As DataRowBuilder)
            ' The base constructor must run first: it attaches the row to its table, and only
            ' after that does Me.Table return something to cast on the next line.
            MyBase.New(rb)
            ' The cast is done once per row instead of on every property access. If the row's
            ' table is not a clsDtProduct, CType throws here and construction fails.
            Me.m_dtProduct = CType(Me.Table, clsDbProduct.clsDtProduct)
        End Sub

        ''' <summary>
        ''' Unguarded getter: there is no Try and no null helper, so a DBNull here surfaces as the
        ''' conversion's own exception and not as a StrongTypingException. The same holds for the
        ''' barcode, statement and description properties.
        ''' </summary>
        Public Property fldProductCode() As String
            Get
                Return CType(Me(Me.m_dtProduct.fldProductCodeColumn), String)
            End Get
            Set(ByVal value As String)
                ' Indexer assignment goes through the DataRow change machinery. It raises the
                ' table's ColumnChanging and ColumnChanged events, and inside BeginEdit the value
                ' stays proposed until EndEdit. On a deleted row it throws instead of storing the
                ' value.
                Me(Me.m_dtProduct.fldProductCodeColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Long holds up to 19 digits, so a 13-digit EAN-13 value fits. An Integer tops out at
        ''' 2147483647 (10 digits) and would overflow.
        ''' </summary>
        Public Property fldProductEANBarcode() As Long
            Get
                ' CType from Object follows Visual Basic conversion rules. A stored value of
                ' another numeric type or numeric text is converted to Long, not rejected.
                Return CType(Me(Me.m_dtProduct.fldProductEANBarcodeColumn), Long)
            End Get
            Set(ByVal value As Long)
                Me(Me.m_dtProduct.fldProductEANBarcodeColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Same unguarded pattern as fldProductCode: reading a DBNull fails with the raw conversion
        ''' exception.
        ''' </summary>
        Public Property fldProductGeneralStatement() As String
            Get
                Return CType(Me(Me.m_dtProduct.fldProductGeneralStatementColumn), String)
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtProduct.fldProductGeneralStatementColumn) = value
            End Set
        End Property

        Public Property fldProductDescription() As String
            Get
                Return CType(Me(Me.m_dtProduct.fldProductDescriptionColumn), String)
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtProduct.fldProductDescriptionColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Guarded getter: converting DBNull to Decimal raises InvalidCastException, which is
        ''' rethrown as StrongTypingException with the original as its inner exception. Call
        ''' IsfldProductFixWeightNull first whenever the value may be missing.
        ''' </summary>
        Public Property fldProductFixWeight() As Decimal
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.fldProductFixWeightColumn), Decimal)
                Catch e As InvalidCastException
                    ' Every InvalidCastException from the conversion is reported with this text,
                    ' so the inner exception carries the actual cause of the failure.
                    Throw New StrongTypingException("The value for column 'fldProductFixWeight' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                ' The Decimal parameter can never carry DBNull, so this setter can only store a
                ' value. Clearing the column is left to SetfldProductFixWeightNull.
                Me(Me.m_dtProduct.fldProductFixWeightColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' DataRow.IsNull is true only for DBNull. When it returns False, the guarded getter above
        ''' does not hit the DBNull failure.
        ''' </summary>
        Public Function IsfldProductFixWeightNull() As Boolean
            Return Me.IsNull(Me.m_dtProduct.fldProductFixWeightColumn)
        End Function

        ''' <summary>
        ''' Convert.DBNull is the same object as DBNull.Value. Afterwards IsfldProductFixWeightNull
        ''' returns True and the getter throws until a value is assigned again. If the column
        ''' disallows nulls, the assignment throws NoNullAllowedException.
        ''' </summary>
        Public Sub SetfldProductFixWeightNull()
            Me(Me.m_dtProduct.fldProductFixWeightColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Guarded Decimal like fldProductFixWeight, and its null helpers behave the same way. This
        ''' column is written on its own, independently of the fixed and maximum weight columns.
        ''' </summary>
        Public Property fldProductMinWeight() As Decimal
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.fldProductMinWeightColumn), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductMinWeight' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtProduct.fldProductMinWeightColumn) = value
            End Set
        End Property

        Public Function IsfldProductMinWeightNull() As Boolean
            Return Me.IsNull(Me.m_dtProduct.fldProductMinWeightColumn)
        End Function

        Public Sub SetfldProductMinWeightNull()
            Me(Me.m_dtProduct.fldProductMinWeightColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Guarded Decimal with the same null helper pair. Nothing here relates its value to
        ''' fldProductMinWeight.
        ''' </summary>
        Public Property fldProductMaxWeight() As Decimal
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.fldProductMaxWeightColumn), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductMaxWeight' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtProduct.fldProductMaxWeightColumn) = value
            End Set
        End Property

        Public Function IsfldProductMaxWeightNull() As Boolean
            Return Me.IsNull(Me.m_dtProduct.fldProductMaxWeightColumn)
        End Function

        Public Sub SetfldProductMaxWeightNull()
            Me(Me.m_dtProduct.fldProductMaxWeightColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Short limits the value to -32768..32767. A stored value outside that range fails the
        ''' conversion, and that failure is also reported as a StrongTypingException.
        ''' </summary>
        Public Property fldProductMSAGrade() As Short
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.fldProductMSAGradeColumn), Short)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductMSAGrade' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Short)
                Me(Me.m_dtProduct.fldProductMSAGradeColumn) = value
            End Set
        End Property

        Public Function IsfldProductMSAGradeNull() As Boolean
            Return Me.IsNull(Me.m_dtProduct.fldProductMSAGradeColumn)
        End Function

        ''' <summary>
        ''' After this call, fldProductMSAGrade throws on read until it is assigned again, so test
        ''' IsfldProductMSAGradeNull first.
        ''' </summary>
        Public Sub SetfldProductMSAGradeNull()
            Me(Me.m_dtProduct.fldProductMSAGradeColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' A guarded String, unlike fldProductCode. A missing value raises StrongTypingException
        ''' naming the column, so callers check IsfldProductHungStyleNull before reading.
        ''' </summary>
        Public Property fldProductHungStyle() As String
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.fldProductHungStyleColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductHungStyle' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtProduct.fldProductHungStyleColumn) = value
            End Set
        End Property

        Public Function IsfldProductHungStyleNull() As Boolean
            Return Me.IsNull(Me.m_dtProduct.fldProductHungStyleColumn)
        End Function

        Public Sub SetfldProductHungStyleNull()
            Me(Me.m_dtProduct.fldProductHungStyleColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Unguarded Long, like the five grade IDs that follow. None of them has null helpers, so a
        ''' row holding DBNull in any of these columns fails on read with the conversion's own
        ''' exception.
        ''' </summary>
        Public Property fldMSAGrillGradeID() As Long
            Get
                Return CType(Me(Me.m_dtProduct.fldMSAGrillGradeIDColumn), Long)
            End Get
            Set(ByVal value As Long)
                Me(Me.m_dtProduct.fldMSAGrillGradeIDColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Same unguarded Long pattern as fldMSAGrillGradeID.
        ''' </summary>
        Public Property fldMSACornGradeID() As Long
            Get
                Return CType(Me(Me.m_dtProduct.fldMSACornGradeIDColumn), Long)
            End Get
            Set(ByVal value As Long)
                Me(Me.m_dtProduct.fldMSACornGradeIDColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Same unguarded Long pattern as fldMSAGrillGradeID.
        ''' </summary>
        Public Property fldMSARoastGradeID() As Long
            Get
                Return CType(Me(Me.m_dtProduct.fldMSARoastGradeIDColumn), Long)
            End Get
            Set(ByVal value As Long)
                Me(Me.m_dtProduct.fldMSARoastGradeIDColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Same unguarded Long pattern as fldMSAGrillGradeID.
        ''' </summary>
        Public Property fldMSAStirFryGradeID() As Long
            Get
                Return CType(Me(Me.m_dtProduct.fldMSAStirFryGradeIDColumn), Long)
            End Get
            Set(ByVal value As Long)
                Me(Me.m_dtProduct.fldMSAStirFryGradeIDColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Same unguarded Long pattern as fldMSAGrillGradeID.
        ''' </summary>
        Public Property fldMSASlowCookGradeID() As Long
            Get
                Return CType(Me(Me.m_dtProduct.fldMSASlowCookGradeIDColumn), Long)
            End Get
            Set(ByVal value As Long)
                Me(Me.m_dtProduct.fldMSASlowCookGradeIDColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Same unguarded Long pattern as fldMSAGrillGradeID.
        ''' </summary>
        Public Property fldMSAThinSliceGradeID() As Long
            Get
                Return CType(Me(Me.m_dtProduct.fldMSAThinSliceGradeIDColumn), Long)
            End Get
            Set(ByVal value As Long)
                Me(Me.m_dtProduct.fldMSAThinSliceGradeIDColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Unguarded Boolean. Under Visual Basic conversion rules a numeric stored value is
        ''' accepted: 0 reads as False and any non-zero value, such as 1 or -1, reads as True.
        ''' </summary>
        Public Property fldProductActive() As Boolean
            Get
                Return CType(Me(Me.m_dtProduct.fldProductActiveColumn), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me(Me.m_dtProduct.fldProductActiveColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Same unguarded Boolean conversion as fldProductActive, with no null helpers.
        ''' </summary>
        Public Property fldProductEnterPieces() As Boolean
            Get
                Return CType(Me(Me.m_dtProduct.fldProductEnterPiecesColumn), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me(Me.m_dtProduct.fldProductEnterPiecesColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Guarded Decimal. Decimal keeps base-10 digits exactly, so a stored 12.35 reads back as
        ''' 12.35 with no binary rounding.
        ''' </summary>
        Public Property fldProductPrice() As Decimal
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.fldProductPriceColumn), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductPrice' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtProduct.fldProductPriceColumn) = value
            End Set
        End Property

        Public Function IsfldProductPriceNull() As Boolean
            Return Me.IsNull(Me.m_dtProduct.fldProductPriceColumn)
        End Function

        ''' <summary>
        ''' Clears the price to DBNull, which is different from storing 0D. IsfldProductPriceNull
        ''' returns True only after this call, never after assigning zero.
        ''' </summary>
        Public Sub SetfldProductPriceNull()
            Me(Me.m_dtProduct.fldProductPriceColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Unguarded Boolean like fldProductActive. It has no Is/Set null pair, so a DBNull fails
        ''' on read.
        ''' </summary>
        Public Property fldProductUseExpiry() As Boolean
            Get
                Return CType(Me(Me.m_dtProduct.fldProductUseExpiryColumn), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me(Me.m_dtProduct.fldProductUseExpiryColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Guarded Decimal with the usual null pair. Read it only after IsfldProductTareWeightNull
        ''' returns False.
        ''' </summary>
        Public Property fldProductTareWeight() As Decimal
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.fldProductTareWeightColumn), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductTareWeight' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtProduct.fldProductTareWeightColumn) = value
            End Set
        End Property

        Public Function IsfldProductTareWeightNull() As Boolean
            Return Me.IsNull(Me.m_dtProduct.fldProductTareWeightColumn)
        End Function

        Public Sub SetfldProductTareWeightNull()
            Me(Me.m_dtProduct.fldProductTareWeightColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Guarded Integer. For example, after SetfldProductTypeIDNull, IsfldProductTypeIDNull
        ''' returns True and reading this property throws StrongTypingException until a value such
        ''' as 3 is assigned.
        ''' </summary>
        Public Property fldProductTypeID() As Integer
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.fldProductTypeIDColumn), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductTypeID' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Integer)
                Me(Me.m_dtProduct.fldProductTypeIDColumn) = value
            End Set
        End Property

        Public Function IsfldProductTypeIDNull() As Boolean
            Return Me.IsNull(Me.m_dtProduct.fldProductTypeIDColumn)
        End Function

        Public Sub SetfldProductTypeIDNull()
            Me(Me.m_dtProduct.fldProductTypeIDColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Guarded Boolean. Unlike the unguarded flags above, the column can be in a third, DBNull
        ''' state that is tested with IsfldProductTaxNull.
        ''' </summary>
        Public Property fldProductTax() As Boolean
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.fldProductTaxColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductTax' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(Me.m_dtProduct.fldProductTaxColumn) = value
            End Set
        End Property

        Public Function IsfldProductTaxNull() As Boolean
            Return Me.IsNull(Me.m_dtProduct.fldProductTaxColumn)
        End Function

        Public Sub SetfldProductTaxNull()
            Me(Me.m_dtProduct.fldProductTaxColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Guarded Boolean with its own null pair, so False and DBNull stay distinguishable.
        ''' </summary>
        Public Property fldProductWeightBase() As Boolean
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.fldProductWeightBaseColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductWeightBase' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(Me.m_dtProduct.fldProductWeightBaseColumn) = value
            End Set
        End Property

        Public Function IsfldProductWeightBaseNull() As Boolean
            Return Me.IsNull(Me.m_dtProduct.fldProductWeightBaseColumn)
        End Function

        Public Sub SetfldProductWeightBaseNull()
            Me(Me.m_dtProduct.fldProductWeightBaseColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Guarded Short with the same -32768..32767 range limit as fldProductMSAGrade.
        ''' </summary>
        Public Property fldSpecieCode() As Short
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.fldSpecieCodeColumn), Short)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldSpecieCode' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Short)
                Me(Me.m_dtProduct.fldSpecieCodeColumn) = value
            End Set
        End Property

        Public Function IsfldSpecieCodeNull() As Boolean
            Return Me.IsNull(Me.m_dtProduct.fldSpecieCodeColumn)
        End Function

        Public Sub SetfldSpecieCodeNull()
            Me(Me.m_dtProduct.fldSpecieCodeColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Guarded String. A missing value throws and does not come back as an empty string, so
        ''' code that treats "" and DBNull alike has to test IsfldProductPackageNull itself.
        ''' </summary>
        Public Property fldProductPackage() As String
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.fldProductPackageColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductPackage' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtProduct.fldProductPackageColumn) = value
            End Set
        End Property

        Public Function IsfldProductPackageNull() As Boolean
            Return Me.IsNull(Me.m_dtProduct.fldProductPackageColumn)
        End Function

        Public Sub SetfldProductPackageNull()
            Me(Me.m_dtProduct.fldProductPackageColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Guarded String with the same null pair and behaviour as fldProductPackage.
        ''' </summary>
        Public Property fldProductGrade() As String
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.fldProductGradeColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductGrade' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtProduct.fldProductGradeColumn) = value
            End Set
        End Property

        Public Function IsfldProductGradeNull() As Boolean
            Return Me.IsNull(Me.m_dtProduct.fldProductGradeColumn)
        End Function

        Public Sub SetfldProductGradeNull()
            Me(Me.m_dtProduct.fldProductGradeColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Guarded String. SetfldProductAccountingCodeNull stores DBNull, which is different from
        ''' assigning an empty string.
        ''' </summary>
        Public Property fldProductAccountingCode() As String
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.fldProductAccountingCodeColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductAccountingCode' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtProduct.fldProductAccountingCodeColumn) = value
            End Set
        End Property

        Public Function IsfldProductAccountingCodeNull() As Boolean
            Return Me.IsNull(Me.m_dtProduct.fldProductAccountingCodeColumn)
        End Function

        Public Sub SetfldProductAccountingCodeNull()
            Me(Me.m_dtProduct.fldProductAccountingCodeColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Guarded Decimal. This column and fldProductMinLevel2 each have their own null state and
        ''' are read and written separately.
        ''' </summary>
        Public Property fldProductMinLevel() As Decimal
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.fldProductMinLevelColumn), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductMinLevel' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtProduct.fldProductMinLevelColumn) = value
            End Set
        End Property

        Public Function IsfldProductMinLevelNull() As Boolean
            Return Me.IsNull(Me.m_dtProduct.fldProductMinLevelColumn)
        End Function

        Public Sub SetfldProductMinLevelNull()
            Me(Me.m_dtProduct.fldProductMinLevelColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Guarded Decimal with its own null pair.
        ''' </summary>
        Public Property fldProductValue() As Decimal
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.fldProductValueColumn), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductValue' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtProduct.fldProductValueColumn) = value
            End Set
        End Property

        Public Function IsfldProductValueNull() As Boolean
            Return Me.IsNull(Me.m_dtProduct.fldProductValueColumn)
        End Function

        Public Sub SetfldProductValueNull()
            Me(Me.m_dtProduct.fldProductValueColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Guarded Decimal with its own null pair.
        ''' </summary>
        Public Property fldProductLevel() As Decimal
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.fldProductLevelColumn), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductLevel' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtProduct.fldProductLevelColumn) = value
            End Set
        End Property

        Public Function IsfldProductLevelNull() As Boolean
            Return Me.IsNull(Me.m_dtProduct.fldProductLevelColumn)
        End Function

        Public Sub SetfldProductLevelNull()
            Me(Me.m_dtProduct.fldProductLevelColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Guarded Integer, range -2147483648..2147483647. A stored value beyond that range fails
        ''' the conversion and is reported as a StrongTypingException.
        ''' </summary>
        Public Property fldProductPieces() As Integer
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.fldProductPiecesColumn), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductPieces' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Integer)
                Me(Me.m_dtProduct.fldProductPiecesColumn) = value
            End Set
        End Property

        Public Function IsfldProductPiecesNull() As Boolean
            Return Me.IsNull(Me.m_dtProduct.fldProductPiecesColumn)
        End Function

        Public Sub SetfldProductPiecesNull()
            Me(Me.m_dtProduct.fldProductPiecesColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Second guarded Decimal of the same kind as fldProductMinLevel, stored in its own column
        ''' with its own null helpers.
        ''' </summary>
        Public Property fldProductMinLevel2() As Decimal
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.fldProductMinLevel2Column), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductMinLevel2' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtProduct.fldProductMinLevel2Column) = value
            End Set
        End Property

        Public Function IsfldProductMinLevel2Null() As Boolean
            Return Me.IsNull(Me.m_dtProduct.fldProductMinLevel2Column)
        End Function

        Public Sub SetfldProductMinLevel2Null()
            Me(Me.m_dtProduct.fldProductMinLevel2Column) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Guarded Decimal. It is written independently of fldProductMinLevel, and this row applies
        ''' no ordering between the two.
        ''' </summary>
        Public Property fldProductMaxLevel() As Decimal
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.fldProductMaxLevelColumn), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductMaxLevel' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtProduct.fldProductMaxLevelColumn) = value
            End Set
        End Property

        Public Function IsfldProductMaxLevelNull() As Boolean
            Return Me.IsNull(Me.m_dtProduct.fldProductMaxLevelColumn)
        End Function

        Public Sub SetfldProductMaxLevelNull()
            Me(Me.m_dtProduct.fldProductMaxLevelColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Guarded String. Whatever text is stored comes back unchanged: the row does not parse it
        ''' or split it into parts.
        ''' </summary>
        Public Property fldProductLevelDays() As String
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.fldProductLevelDaysColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductLevelDays' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtProduct.fldProductLevelDaysColumn) = value
            End Set
        End Property

        Public Function IsfldProductLevelDaysNull() As Boolean
            Return Me.IsNull(Me.m_dtProduct.fldProductLevelDaysColumn)
        End Function

        Public Sub SetfldProductLevelDaysNull()
            Me(Me.m_dtProduct.fldProductLevelDaysColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Second guarded String of the same kind as fldProductLevelDays, with independent null
        ''' helpers.
        ''' </summary>
        Public Property fldProductLevelDays2() As String
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.fldProductLevelDays2Column), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductLevelDays2' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtProduct.fldProductLevelDays2Column) = value
            End Set
        End Property

        Public Function IsfldProductLevelDays2Null() As Boolean
            Return Me.IsNull(Me.m_dtProduct.fldProductLevelDays2Column)
        End Function

        Public Sub SetfldProductLevelDays2Null()
            Me(Me.m_dtProduct.fldProductLevelDays2Column) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Guarded Date, which is System.DateTime. A missing value throws, so check
        ''' IsfldProductLastPrintNull before reading instead of relying on a default date.
        ''' </summary>
        Public Property fldProductLastPrint() As Date
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.fldProductLastPrintColumn), Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductLastPrint' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Date)
                Me(Me.m_dtProduct.fldProductLastPrintColumn) = value
            End Set
        End Property

        Public Function IsfldProductLastPrintNull() As Boolean
            Return Me.IsNull(Me.m_dtProduct.fldProductLastPrintColumn)
        End Function

        ''' <summary>
        ''' Clearing sets DBNull, not DateTime.MinValue. Afterwards IsfldProductLastPrintNull
        ''' returns True and the getter throws.
        ''' </summary>
        Public Sub SetfldProductLastPrintNull()
            Me(Me.m_dtProduct.fldProductLastPrintColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Guarded Boolean with a null pair, so False and DBNull remain separate states.
        ''' </summary>
        Public Property fldProductTriger() As Boolean
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.fldProductTrigerColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductTriger' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(Me.m_dtProduct.fldProductTrigerColumn) = value
            End Set
        End Property

        Public Function IsfldProductTrigerNull() As Boolean
            Return Me.IsNull(Me.m_dtProduct.fldProductTrigerColumn)
        End Function

        Public Sub SetfldProductTrigerNull()
            Me(Me.m_dtProduct.fldProductTrigerColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Guarded Date with the same null handling as fldProductLastPrint.
        ''' </summary>
        Public Property fldProductLastWarning() As Date
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.fldProductLastWarningColumn), Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductLastWarning' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Date)
                Me(Me.m_dtProduct.fldProductLastWarningColumn) = value
            End Set
        End Property

        Public Function IsfldProductLastWarningNull() As Boolean
            Return Me.IsNull(Me.m_dtProduct.fldProductLastWarningColumn)
        End Function

        Public Sub SetfldProductLastWarningNull()
            Me(Me.m_dtProduct.fldProductLastWarningColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Second guarded Decimal of the same kind as fldProductMaxLevel, in its own column.
        ''' </summary>
        Public Property fldProductMaxLevel2() As Decimal
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.fldProductMaxLevel2Column), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductMaxLevel2' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtProduct.fldProductMaxLevel2Column) = value
            End Set
        End Property

        Public Function IsfldProductMaxLevel2Null() As Boolean
            Return Me.IsNull(Me.m_dtProduct.fldProductMaxLevel2Column)
        End Function

        Public Sub SetfldProductMaxLevel2Null()
            Me(Me.m_dtProduct.fldProductMaxLevel2Column) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Guarded Decimal with its own null pair.
        ''' </summary>
        Public Property fldProductLevelWeight() As Decimal
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.fldProductLevelWeightColumn), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductLevelWeight' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtProduct.fldProductLevelWeightColumn) = value
            End Set
        End Property

        Public Function IsfldProductLevelWeightNull() As Boolean
            Return Me.IsNull(Me.m_dtProduct.fldProductLevelWeightColumn)
        End Function

        Public Sub SetfldProductLevelWeightNull()
            Me(Me.m_dtProduct.fldProductLevelWeightColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' The only guarded property without Is/Set null helpers. To test for DBNull, callers must
        ''' use the row's IsNull with the table's fldProductCounterColumn or catch the
        ''' StrongTypingException, and to clear the column they must assign DBNull through the
        ''' indexer themselves.
        ''' </summary>
        Public Property fldProductCounter() As Boolean
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.fldProductCounterColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductCounter' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(Me.m_dtProduct.fldProductCounterColumn) = value
            End Set
        End Property

    End Class

End Class
