' Gives typed access to the columns of one product row: each column gets a property of the
' column's .NET type, and most also get an Is...Null test and a Set...Null clear. Every accessor
' finds its DataColumn through the row's m_dtProduct table reference rather than by name. Getters
' unbox the stored Object. Most of them wrap the InvalidCastException that a DBNull value raises
' in a StrongTypingException, so callers are expected to test Is...Null before reading. A
' row-change EventArgs type carries a row together with its DataRowAction, and a small entry type
' holds a product code, quantity and weight.
Option Explicit On
Option Strict On

Imports System.Xml.Serialization
Imports System.Data.SqlClient
Imports System.ComponentModel

Partial Public NotInheritable Class clsDbProduct
    ''' <summary>
    ''' Represents strongly named DataRow class.
    ''' </summary>
    Partial Public Class clsDrProduct
        Inherits DataRow

        ''' <summary>
        ''' Returns True only when the stored value is DBNull. Passing the DataColumn object from
        ''' m_dtProduct, instead of a column name, means DataRow.IsNull does no name lookup on each
        ''' call.
        ''' </summary>
        Public Function IsfldPriceRetailPrice3Null() As Boolean
            Return Me.IsNull(Me.m_dtProduct.fldPriceRetailPrice3Column)
        End Function
        ''' <summary>
        ''' Convert.DBNull is the DBNull.Value singleton. A Decimal setter cannot express "no
        ''' value", so assigning DBNull here is how the field is cleared. Whether the table accepts
        ''' it depends on the column's AllowDBNull setting.
        ''' </summary>
        Public Sub SetfldPriceRetailPrice3Null()
            Me(Me.m_dtProduct.fldPriceRetailPrice3Column) = Convert.DBNull
        End Sub
        ''' <summary>
        ''' Example: after fldPriceRetailPrice4 = 12.5D the row holds a boxed Decimal 12.5, and
        ''' reading returns 12.5. After SetfldPriceRetailPrice4Null the same read throws instead of
        ''' returning 0, so a missing price is never mistaken for a free one.
        ''' </summary>
        Public Property fldPriceRetailPrice4() As Decimal
            Get
                ' The Try only translates the failure into another exception. No default value is
                ' returned on any path, so callers must either check IsfldPriceRetailPrice4Null
                ' first or handle StrongTypingException.
                Try
                    ' CType from Object goes through the Visual Basic conversion runtime. A boxed
                    ' Decimal is returned as is, while DBNull cannot be converted and raises
                    ' InvalidCastException.
                    Return CType(Me(Me.m_dtProduct.fldPriceRetailPrice4Column), Decimal)
                Catch e As InvalidCastException
                    ' The caught exception becomes the InnerException, so the original cast
                    ' failure stays available when diagnosing a bad row.
                    Throw New StrongTypingException("The value for column 'fldPriceRetailPrice4' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                ' Writing through the DataRow indexer uses the table's normal change path. The
                ' column's type coercion and constraints apply, column and row change events fire,
                ' and an attached Unchanged row becomes Modified.
                Me(Me.m_dtProduct.fldPriceRetailPrice4Column) = value
            End Set
        End Property
        ''' <summary>
        ''' Pairs with the getter above: a True result here is exactly the case in which reading
        ''' fldPriceRetailPrice4 would throw.
        ''' </summary>
        Public Function IsfldPriceRetailPrice4Null() As Boolean
            Return Me.IsNull(Me.m_dtProduct.fldPriceRetailPrice4Column)
        End Function
        ''' <summary>
        ''' After this call IsfldPriceRetailPrice4Null returns True until a new Decimal is assigned
        ''' through the property.
        ''' </summary>
        Public Sub SetfldPriceRetailPrice4Null()
            Me(Me.m_dtProduct.fldPriceRetailPrice4Column) = Convert.DBNull
        End Sub
        Public Property fldPriceRetailPrice5() As Decimal
            Get
                Try
                    ' Same unboxing rule as the other price columns: only a value the runtime can
                    ' turn into Decimal gets through, and DBNull ends in the Catch below.
                    Return CType(Me(Me.m_dtProduct.fldPriceRetailPrice5Column), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldPriceRetailPrice5' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtProduct.fldPriceRetailPrice5Column) = value
            End Set
        End Property
        Public Function IsfldPriceRetailPrice5Null() As Boolean
            Return Me.IsNull(Me.m_dtProduct.fldPriceRetailPrice5Column)
        End Function
        Public Sub SetfldPriceRetailPrice5Null()
            Me(Me.m_dtProduct.fldPriceRetailPrice5Column) = Convert.DBNull
        End Sub
        ''' <summary>
        ''' This price slot follows the same read, write and null-test pattern as the other numbered
        ''' retail prices. They differ only in the DataColumn each one targets in m_dtProduct.
        ''' </summary>
        Public Property fldPriceRetailPrice6() As Decimal
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.fldPriceRetailPrice6Column), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldPriceRetailPrice6' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtProduct.fldPriceRetailPrice6Column) = value
            End Set
        End Property
        Public Function IsfldPriceRetailPrice6Null() As Boolean
            Return Me.IsNull(Me.m_dtProduct.fldPriceRetailPrice6Column)
        End Function
        Public Sub SetfldPriceRetailPrice6Null()
            Me(Me.m_dtProduct.fldPriceRetailPrice6Column) = Convert.DBNull
        End Sub
        ''' <summary>
        ''' A String column gives no empty-string fallback. A DBNull description throws like a
        ''' numeric column would, so code that displays it should test
        ''' IsfldProductRetailReadyDescriptionNull first.
        ''' </summary>
        Public Property fldProductRetailReadyDescription() As String
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.fldProductRetailReadyDescriptionColumn), String)
                Catch e As InvalidCastException
                    ' The two literals are joined with &, so the message is the same single
                    ' sentence as in the other accessors.
                    Throw New StrongTypingException("The value for column 'fldProductRetailReadyDescription' in table 'dtDataTable' is DBN" & _
                            "ull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtProduct.fldProductRetailReadyDescriptionColumn) = value
            End Set
        End Property
        ''' <summary>
        ''' For a String column, DBNull and an empty string are different states. This test is True
        ''' only for DBNull, never for "".
        ''' </summary>
        Public Function IsfldProductRetailReadyDescriptionNull() As Boolean
            Return Me.IsNull(Me.m_dtProduct.fldProductRetailReadyDescriptionColumn)
        End Function
        Public Sub SetfldProductRetailReadyDescriptionNull()
            Me(Me.m_dtProduct.fldProductRetailReadyDescriptionColumn) = Convert.DBNull
        End Sub
        ''' <summary>
        ''' The value is converted to Integer by CType. A DBNull target reads as an exception here,
        ''' not as zero.
        ''' </summary>
        Public Property fldProductPickedTarget() As Integer
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.fldProductPickedTargetColumn), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductPickedTarget' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Integer)
                Me(Me.m_dtProduct.fldProductPickedTargetColumn) = value
            End Set
        End Property
        Public Function IsfldProductPickedTargetNull() As Boolean
            Return Me.IsNull(Me.m_dtProduct.fldProductPickedTargetColumn)
        End Function
        Public Sub SetfldProductPickedTargetNull()
            Me(Me.m_dtProduct.fldProductPickedTargetColumn) = Convert.DBNull
        End Sub
        ''' <summary>
        ''' Weight is a Decimal like the prices, so fractional values are kept exactly rather than
        ''' rounded through a floating type.
        ''' </summary>
        Public Property fldProductPickedTargetWeight() As Decimal
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.fldProductPickedTargetWeightColumn), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductPickedTargetWeight' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtProduct.fldProductPickedTargetWeightColumn) = value
            End Set
        End Property
        Public Function IsfldProductPickedTargetWeightNull() As Boolean
            Return Me.IsNull(Me.m_dtProduct.fldProductPickedTargetWeightColumn)
        End Function
        Public Sub SetfldProductPickedTargetWeightNull()
            Me(Me.m_dtProduct.fldProductPickedTargetWeightColumn) = Convert.DBNull
        End Sub
        Public Property fldProductRetailReadyFixWeight() As Decimal
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.fldProductRetailReadyFixWeightColumn), Decimal)
                Catch e As InvalidCastException
                    ' The trailing "" appends nothing; the message ends with "DBNull.", the same
                    ' as the other accessors.
                    Throw New StrongTypingException("The value for column 'fldProductRetailReadyFixWeight' in table 'dtDataTable' is DBNull." & _
                            "", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtProduct.fldProductRetailReadyFixWeightColumn) = value
            End Set
        End Property
        Public Function IsfldProductRetailReadyFixWeightNull() As Boolean
            Return Me.IsNull(Me.m_dtProduct.fldProductRetailReadyFixWeightColumn)
        End Function
        Public Sub SetfldProductRetailReadyFixWeightNull()
            Me(Me.m_dtProduct.fldProductRetailReadyFixWeightColumn) = Convert.DBNull
        End Sub
        ''' <summary>
        ''' For a Boolean column, DBNull is a third state separate from False. Only
        ''' IsfldProductPiecesDependentNull can tell "not set" apart from an explicit False, because
        ''' the getter throws for the former.
        ''' </summary>
        Public Property fldProductPiecesDependent() As Boolean
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.fldProductPiecesDependentColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductPiecesDependent' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                ' Assigning False stores a real False, which clears the null state. After this,
                ' IsfldProductPiecesDependentNull returns False.
                Me(Me.m_dtProduct.fldProductPiecesDependentColumn) = value
            End Set
        End Property
        Public Function IsfldProductPiecesDependentNull() As Boolean
            Return Me.IsNull(Me.m_dtProduct.fldProductPiecesDependentColumn)
        End Function
        Public Sub SetfldProductPiecesDependentNull()
            Me(Me.m_dtProduct.fldProductPiecesDependentColumn) = Convert.DBNull
        End Sub
        Public Property fldPriceRetailPrice7() As Decimal
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.fldPriceRetailPrice7Column), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldPriceRetailPrice7' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtProduct.fldPriceRetailPrice7Column) = value
            End Set
        End Property
        Public Function IsfldPriceRetailPrice7Null() As Boolean
            Return Me.IsNull(Me.m_dtProduct.fldPriceRetailPrice7Column)
        End Function
        Public Sub SetfldPriceRetailPrice7Null()
            Me(Me.m_dtProduct.fldPriceRetailPrice7Column) = Convert.DBNull
        End Sub
        Public Property fldPriceRetailPrice8() As Decimal
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.fldPriceRetailPrice8Column), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldPriceRetailPrice8' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtProduct.fldPriceRetailPrice8Column) = value
            End Set
        End Property
        Public Function IsfldPriceRetailPrice8Null() As Boolean
            Return Me.IsNull(Me.m_dtProduct.fldPriceRetailPrice8Column)
        End Function
        Public Sub SetfldPriceRetailPrice8Null()
            Me(Me.m_dtProduct.fldPriceRetailPrice8Column) = Convert.DBNull
        End Sub
        Public Property fldPriceRetailPrice9() As Decimal
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.fldPriceRetailPrice9Column), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldPriceRetailPrice9' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtProduct.fldPriceRetailPrice9Column) = value
            End Set
        End Property
        Public Function IsfldPriceRetailPrice9Null() As Boolean
            Return Me.IsNull(Me.m_dtProduct.fldPriceRetailPrice9Column)
        End Function
        Public Sub SetfldPriceRetailPrice9Null()
            Me(Me.m_dtProduct.fldPriceRetailPrice9Column) = Convert.DBNull
        End Sub
        ''' <summary>
        ''' The highest-numbered retail price in this file, handled by the same
        ''' DBNull-to-StrongTypingException rule as prices 4 to 9.
        ''' </summary>
        Public Property fldPriceRetailPrice10() As Decimal
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.fldPriceRetailPrice10Column), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldPriceRetailPrice10' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtProduct.fldPriceRetailPrice10Column) = value
            End Set
        End Property
        Public Function IsfldPriceRetailPrice10Null() As Boolean
            Return Me.IsNull(Me.m_dtProduct.fldPriceRetailPrice10Column)
        End Function
        Public Sub SetfldPriceRetailPrice10Null()
            Me(Me.m_dtProduct.fldPriceRetailPrice10Column) = Convert.DBNull
        End Sub
        ''' <summary>
        ''' Reading this flag on a row where it was never set throws rather than reading as False.
        ''' Filters over many rows should test IsfldProductHideReplenishmentNull per row.
        ''' </summary>
        Public Property fldProductHideReplenishment() As Boolean
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.fldProductHideReplenishmentColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductHideReplenishment' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(Me.m_dtProduct.fldProductHideReplenishmentColumn) = value
            End Set
        End Property
        Public Function IsfldProductHideReplenishmentNull() As Boolean
            Return Me.IsNull(Me.m_dtProduct.fldProductHideReplenishmentColumn)
        End Function
        Public Sub SetfldProductHideReplenishmentNull()
            Me(Me.m_dtProduct.fldProductHideReplenishmentColumn) = Convert.DBNull
        End Sub
        ''' <summary>
        ''' Integer count with the usual null handling. A stored 0 and DBNull are different, and
        ''' only 0 reads back without an exception.
        ''' </summary>
        Public Property fldProductWarningDays() As Integer
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.fldProductWarningDaysColumn), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductWarningDays' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Integer)
                Me(Me.m_dtProduct.fldProductWarningDaysColumn) = value
            End Set
        End Property
        Public Function IsfldProductWarningDaysNull() As Boolean
            Return Me.IsNull(Me.m_dtProduct.fldProductWarningDaysColumn)
        End Function
        Public Sub SetfldProductWarningDaysNull()
            Me(Me.m_dtProduct.fldProductWarningDaysColumn) = Convert.DBNull
        End Sub
        ''' <summary>
        ''' Unlike the accessors above, this getter has no Try and there is no Is/Set...Null pair. A
        ''' DBNull here escapes as a plain InvalidCastException, which a handler catching
        ''' StrongTypingException does not catch.
        ''' </summary>
        Public Property fldMSAShabuShabuGradeID() As Long
            Get
                Return CType(Me(Me.m_dtProduct.fldMSAShabuShabuGradeIDColumn), Long)
            End Get
            Set(ByVal value As Long)
                ' Stores a boxed Long. Any conversion to the column's own storage type is left to
                ' the DataRow indexer.
                Me(Me.m_dtProduct.fldMSAShabuShabuGradeIDColumn) = value
            End Set
        End Property
        ''' <summary>
        ''' Same shape as fldMSAShabuShabuGradeID: direct CType with no wrapping, so a cast failure
        ''' surfaces unchanged.
        ''' </summary>
        Public Property fldMSAYakinikuGradeID() As Long
            Get
                Return CType(Me(Me.m_dtProduct.fldMSAYakinikuGradeIDColumn), Long)
            End Get
            Set(ByVal value As Long)
                Me(Me.m_dtProduct.fldMSAYakinikuGradeIDColumn) = value
            End Set
        End Property
        ''' <summary>
        ''' Boolean with the full null pattern, so "unknown" must be tested with
        ''' IsfldProductFrozenNull before reading.
        ''' </summary>
        Public Property fldProductFrozen() As Boolean
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.fldProductFrozenColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductFrozen' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(Me.m_dtProduct.fldProductFrozenColumn) = value
            End Set
        End Property
        Public Function IsfldProductFrozenNull() As Boolean
            Return Me.IsNull(Me.m_dtProduct.fldProductFrozenColumn)
        End Function
        Public Sub SetfldProductFrozenNull()
            Me(Me.m_dtProduct.fldProductFrozenColumn) = Convert.DBNull
        End Sub
        ''' <summary>
        ''' Same Boolean rule as fldProductFrozen: DBNull does not read as False.
        ''' </summary>
        Public Property fldProductExport() As Boolean
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.fldProductExportColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductExport' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(Me.m_dtProduct.fldProductExportColumn) = value
            End Set
        End Property
        Public Function IsfldProductExportNull() As Boolean
            Return Me.IsNull(Me.m_dtProduct.fldProductExportColumn)
        End Function
        Public Sub SetfldProductExportNull()
            Me(Me.m_dtProduct.fldProductExportColumn) = Convert.DBNull
        End Sub
        ''' <summary>
        ''' Returns the stored text unchanged, with no trimming or defaulting. A null value is only
        ''' detectable through IsfldProductCustom4Null.
        ''' </summary>
        Public Property fldProductCustom4() As String
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.fldProductCustom4Column), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductCustom4' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtProduct.fldProductCustom4Column) = value
            End Set
        End Property
        Public Function IsfldProductCustom4Null() As Boolean
            Return Me.IsNull(Me.m_dtProduct.fldProductCustom4Column)
        End Function
        Public Sub SetfldProductCustom4Null()
            Me(Me.m_dtProduct.fldProductCustom4Column) = Convert.DBNull
        End Sub
        ''' <summary>
        ''' Same behaviour as fldProductCustom4, bound to a separate column.
        ''' </summary>
        Public Property fldProductCustom5() As String
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.fldProductCustom5Column), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductCustom5' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtProduct.fldProductCustom5Column) = value
            End Set
        End Property
        Public Function IsfldProductCustom5Null() As Boolean
            Return Me.IsNull(Me.m_dtProduct.fldProductCustom5Column)
        End Function
        Public Sub SetfldProductCustom5Null()
            Me(Me.m_dtProduct.fldProductCustom5Column) = Convert.DBNull
        End Sub
        ''' <summary>
        ''' Boolean flag with the usual three states: True, False, or DBNull detected by
        ''' IsProductIsSynchNull.
        ''' </summary>
        Public Property ProductIsSynch() As Boolean
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.ProductIsSynchColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ProductIsSynch' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(Me.m_dtProduct.ProductIsSynchColumn) = value
            End Set
        End Property
        Public Function IsProductIsSynchNull() As Boolean
            Return Me.IsNull(Me.m_dtProduct.ProductIsSynchColumn)
        End Function
        Public Sub SetProductIsSynchNull()
            Me(Me.m_dtProduct.ProductIsSynchColumn) = Convert.DBNull
        End Sub
        ''' <summary>
        ''' Text accessor with the standard rule: a DBNull label raises StrongTypingException
        ''' carrying the column name.
        ''' </summary>
        Public Property ProductLabel() As String
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.ProductLabelColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ProductLabel' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtProduct.ProductLabelColumn) = value
            End Set
        End Property
        Public Function IsProductLabelNull() As Boolean
            Return Me.IsNull(Me.m_dtProduct.ProductLabelColumn)
        End Function
        Public Sub SetProductLabelNull()
            Me(Me.m_dtProduct.ProductLabelColumn) = Convert.DBNull
        End Sub
        ''' <summary>
        ''' Decimal price in a column separate from the fldPriceRetailPrice series. Reading and
        ''' writing one does not touch the other.
        ''' </summary>
        Public Property ProductPrice2() As Decimal
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.ProductPrice2Column), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ProductPrice2' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtProduct.ProductPrice2Column) = value
            End Set
        End Property
        Public Function IsProductPrice2Null() As Boolean
            Return Me.IsNull(Me.m_dtProduct.ProductPrice2Column)
        End Function
        Public Sub SetProductPrice2Null()
            Me(Me.m_dtProduct.ProductPrice2Column) = Convert.DBNull
        End Sub
        ''' <summary>
        ''' The colour is kept as a String and returned exactly as stored. Nothing here parses or
        ''' checks it, so turning it into a colour is up to the caller.
        ''' </summary>
        Public Property ProductPosForeColor() As String
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.ProductPosForeColorColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ProductPosForeColor' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtProduct.ProductPosForeColorColumn) = value
            End Set
        End Property
        Public Function IsProductPosForeColorNull() As Boolean
            Return Me.IsNull(Me.m_dtProduct.ProductPosForeColorColumn)
        End Function
        Public Sub SetProductPosForeColorNull()
            Me(Me.m_dtProduct.ProductPosForeColorColumn) = Convert.DBNull
        End Sub
        ''' <summary>
        ''' Same String handling as ProductPosForeColor, for a separate column.
        ''' </summary>
        Public Property ProductPosBackColor() As String
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.ProductPosBackColorColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ProductPosBackColor' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtProduct.ProductPosBackColorColumn) = value
            End Set
        End Property
        Public Function IsProductPosBackColorNull() As Boolean
            Return Me.IsNull(Me.m_dtProduct.ProductPosBackColorColumn)
        End Function
        Public Sub SetProductPosBackColorNull()
            Me(Me.m_dtProduct.ProductPosBackColorColumn) = Convert.DBNull
        End Sub
        ''' <summary>
        ''' Integer sort key. Ordering rows by this property throws on the first DBNull row, so null
        ''' rows have to be filtered or placed using IsProductPosSortOrderNull first.
        ''' </summary>
        Public Property ProductPosSortOrder() As Integer
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.ProductPosSortOrderColumn), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ProductPosSortOrder' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Integer)
                Me(Me.m_dtProduct.ProductPosSortOrderColumn) = value
            End Set
        End Property
        Public Function IsProductPosSortOrderNull() As Boolean
            Return Me.IsNull(Me.m_dtProduct.ProductPosSortOrderColumn)
        End Function
        Public Sub SetProductPosSortOrderNull()
            Me(Me.m_dtProduct.ProductPosSortOrderColumn) = Convert.DBNull
        End Sub
        ''' <summary>
        ''' Decimal with the standard null rule. A missing minimum price is reported by
        ''' IsProductMinPriceNull, not read as 0.
        ''' </summary>
        Public Property ProductMinPrice() As Decimal
            Get
                Try
                    Return CType(Me(Me.m_dtProduct.ProductMinPriceColumn), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ProductMinPrice' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtProduct.ProductMinPriceColumn) = value
            End Set
        End Property
        Public Function IsProductMinPriceNull() As Boolean
            Return Me.IsNull(Me.m_dtProduct.ProductMinPriceColumn)
        End Function
        Public Sub SetProductMinPriceNull()
            Me(Me.m_dtProduct.ProductMinPriceColumn) = Convert.DBNull
        End Sub
    End Class
    ''' <summary>
    ''' Row event argument class
    ''' </summary>
    Public Class clsDtProductRowChangeEventArgs
        Inherits EventArgs
        ''' <summary>
        ''' Set only in the constructor and exposed read-only, so a handler cannot swap the row an
        ''' event refers to.
        ''' </summary>
        Private eventRow As clsDbProduct.clsDrProduct
        ''' <summary>
        ''' DataRowAction tells a handler what happened to the row, for example Add, Change, Delete
        ''' or Commit.
        ''' </summary>
        Private eventAction As DataRowAction
        ''' <summary>
        ''' Stores both arguments exactly as given. A Nothing row is not checked and comes back from
        ''' Row as Nothing.
        ''' </summary>
        Public Sub New(ByVal row As clsDbProduct.clsDrProduct, ByVal action As DataRowAction)
            ' Calls the EventArgs constructor before the fields are assigned.
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        ''' <summary>
        ''' Returns the same row instance passed to the constructor, so a handler can read or change
        ''' that row's values directly.
        ''' </summary>
        Public ReadOnly Property Row() As clsDbProduct.clsDrProduct
            Get
                Return Me.eventRow
            End Get
        End Property
        ''' <summary>
        ''' Handlers usually branch on this value to react differently to additions, changes and
        ''' deletions.
        ''' </summary>
        Public ReadOnly Property Action() As DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Holds one line of a stock removal as three independent, writable properties. Nothing links
    ''' it to a product row in the table.
    ''' </summary>
    Public Class ItemStockRemovalEntry

        Public Property ProductCode As String
        Public Property Quantity As Integer
        Public Property Weight As Decimal

        ''' <summary>
        ''' The parameterless constructor leaves ProductCode as Nothing, Quantity as 0 and Weight as
        ''' 0D. This allows creation with an object initializer or by code that needs a no-argument
        ''' constructor.
        ''' </summary>
        Sub New()

        End Sub

        ''' <summary>
        ''' Copies the three values without validation. For example, New ItemStockRemovalEntry("A1",
        ''' -2, 0D) keeps a negative quantity and a zero weight as given.
        ''' </summary>
        Sub New(strProductCode As String, intQuantity As Integer, decWeight As Decimal)
            Me.ProductCode = strProductCode
            Me.Quantity = intQuantity
            Me.Weight = decWeight
        End Sub
    End Class

End Class
