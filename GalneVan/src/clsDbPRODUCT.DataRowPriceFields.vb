' Wraps each column of a product data table as a typed property on a DataRow subclass, plus an
' event-argument class that carries one of these rows together with a DataRowAction. Every
' property reads and writes through the base DataRow indexer, using the column objects exposed by
' m_dtPRODUCT, so a row is only usable while that object is set. Most columns come as a trio: a
' property whose getter converts the stored object with CType, an Is...Null test, and a Set...Null
' writer. Callers are expected to test for null before reading, because the getters throw on
' DBNull instead of returning a default. The two grade ID properties have no trio and no null
' handling.
Partial Public NotInheritable Class clsDbPRODUCT

    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class clsDrPRODUCT
        Inherits DataRow
        
        ''' <summary>
        ''' Decimal view of fldPriceRetailPrice1Column. The getter never returns a default for a
        ''' missing value, so a DBNull cell surfaces as an exception; the same shape repeats for
        ''' each price and flag column below.
        ''' </summary>
        Public Property fldPriceRetailPrice1() As Decimal
            Get
                ' The Try exists only to translate the conversion failure. The catch filters on
                ' InvalidCastException alone, so any other exception from the indexer or
                ' conversion passes through unchanged, such as DeletedRowInaccessibleException
                ' from a deleted row.
                Try 
                    ' Me(column) returns Object, and CType to Decimal unboxes a stored Decimal,
                    ' while a stored DBNull.Value cannot be converted and raises
                    ' InvalidCastException. Example: a cell holding 12.50 returns 12.50; a new row
                    ' whose column has no DefaultValue holds DBNull there and throws.
                    Return CType(Me(Me.m_dtPRODUCT.fldPriceRetailPrice1Column),Decimal)
                Catch e As InvalidCastException
                    ' Wraps the cast failure in StrongTypingException with the original as the
                    ' inner exception, so callers catching the typed-dataset exception still see
                    ' the underlying cause. The table name in the text is fixed and is not read
                    ' from the table object.
                    Throw New StrongTypingException("The value for column 'fldPriceRetailPrice1' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                ' Writes through the DataRow indexer, which checks the value against the column's
                ' DataType and constraints, raises the table's column-changing and column-changed
                ' events, and marks an Unchanged row as Modified; inside BeginEdit the value is
                ' held as the proposed version until EndEdit.
                Me(Me.m_dtPRODUCT.fldPriceRetailPrice1Column) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Returns True when the cell holds DBNull, which is exactly the state in which the getter
        ''' above throws; test this first when a price may be absent.
        ''' </summary>
        Public Function IsfldPriceRetailPrice1Null() As Boolean
            Return Me.IsNull(Me.m_dtPRODUCT.fldPriceRetailPrice1Column)
        End Function
        
        ''' <summary>
        ''' Puts the price back to DBNull, the only way to mark it absent, since the Decimal setter
        ''' cannot carry a null.
        ''' </summary>
        Public Sub SetfldPriceRetailPrice1Null()
            ' Convert.DBNull is the same object as DBNull.Value. The indexer rejects it with
            ' NoNullAllowedException when the column has AllowDBNull set to False, and otherwise
            ' records the change like any other write.
            Me(Me.m_dtPRODUCT.fldPriceRetailPrice1Column) = System.Convert.DBNull
        End Sub
        
        ''' <summary>
        ''' Same contract as price 1 on its own column. Worked example: setting fldPriceRetailPrice2
        ''' = 9.95D makes IsfldPriceRetailPrice2Null return False and the getter return 9.95;
        ''' calling SetfldPriceRetailPrice2Null then flips the test to True and the next read throws
        ''' StrongTypingException.
        ''' </summary>
        Public Property fldPriceRetailPrice2() As Decimal
            Get
                Try 
                    Return CType(Me(Me.m_dtPRODUCT.fldPriceRetailPrice2Column),Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldPriceRetailPrice2' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtPRODUCT.fldPriceRetailPrice2Column) = value
            End Set
        End Property
        
        Public Function IsfldPriceRetailPrice2Null() As Boolean
            Return Me.IsNull(Me.m_dtPRODUCT.fldPriceRetailPrice2Column)
        End Function
        
        Public Sub SetfldPriceRetailPrice2Null()
            Me(Me.m_dtPRODUCT.fldPriceRetailPrice2Column) = System.Convert.DBNull
        End Sub
        
        ''' <summary>
        ''' Price slots 3 to 6 here and 7 to 10 further down repeat this shape. Each Is...Null and
        ''' Set...Null pair touches only its own column, so clearing one slot leaves the others as
        ''' they were.
        ''' </summary>
        Public Property fldPriceRetailPrice3() As Decimal
            Get
                Try 
                    Return CType(Me(Me.m_dtPRODUCT.fldPriceRetailPrice3Column),Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldPriceRetailPrice3' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtPRODUCT.fldPriceRetailPrice3Column) = value
            End Set
        End Property
        
        Public Function IsfldPriceRetailPrice3Null() As Boolean
            Return Me.IsNull(Me.m_dtPRODUCT.fldPriceRetailPrice3Column)
        End Function
        
        Public Sub SetfldPriceRetailPrice3Null()
            Me(Me.m_dtPRODUCT.fldPriceRetailPrice3Column) = System.Convert.DBNull
        End Sub
        
        Public Property fldPriceRetailPrice4() As Decimal
            Get
                Try 
                    Return CType(Me(Me.m_dtPRODUCT.fldPriceRetailPrice4Column),Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldPriceRetailPrice4' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtPRODUCT.fldPriceRetailPrice4Column) = value
            End Set
        End Property
        
        Public Function IsfldPriceRetailPrice4Null() As Boolean
            Return Me.IsNull(Me.m_dtPRODUCT.fldPriceRetailPrice4Column)
        End Function
        
        Public Sub SetfldPriceRetailPrice4Null()
            Me(Me.m_dtPRODUCT.fldPriceRetailPrice4Column) = System.Convert.DBNull
        End Sub
        
        Public Property fldPriceRetailPrice5() As Decimal
            Get
                Try 
                    Return CType(Me(Me.m_dtPRODUCT.fldPriceRetailPrice5Column),Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldPriceRetailPrice5' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtPRODUCT.fldPriceRetailPrice5Column) = value
            End Set
        End Property
        
        Public Function IsfldPriceRetailPrice5Null() As Boolean
            Return Me.IsNull(Me.m_dtPRODUCT.fldPriceRetailPrice5Column)
        End Function
        
        Public Sub SetfldPriceRetailPrice5Null()
            Me(Me.m_dtPRODUCT.fldPriceRetailPrice5Column) = System.Convert.DBNull
        End Sub
        
        Public Property fldPriceRetailPrice6() As Decimal
            Get
                Try 
                    Return CType(Me(Me.m_dtPRODUCT.fldPriceRetailPrice6Column),Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldPriceRetailPrice6' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtPRODUCT.fldPriceRetailPrice6Column) = value
            End Set
        End Property
        
        Public Function IsfldPriceRetailPrice6Null() As Boolean
            Return Me.IsNull(Me.m_dtPRODUCT.fldPriceRetailPrice6Column)
        End Function
        
        Public Sub SetfldPriceRetailPrice6Null()
            Me(Me.m_dtPRODUCT.fldPriceRetailPrice6Column) = System.Convert.DBNull
        End Sub
        
        ''' <summary>
        ''' Text columns follow the same rule as the numeric ones. A DBNull cell is not turned into
        ''' Nothing or an empty string, so reading it throws.
        ''' </summary>
        Public Property fldProductRetailReadyDescription() As String
            Get
                Try 
                    ' CType from Object to String succeeds for a stored String but raises
                    ' InvalidCastException for DBNull, which the catch below wraps.
                    Return CType(Me(Me.m_dtPRODUCT.fldProductRetailReadyDescriptionColumn),String)
                Catch e As InvalidCastException
                    ' The message is split across two literals joined with &, giving the same
                    ' single-line text as the other messages.
                    Throw New StrongTypingException("The value for column 'fldProductRetailReadyDescription' in table 'dtDataTable' is D"& _ 
                            "BNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtPRODUCT.fldProductRetailReadyDescriptionColumn) = value
            End Set
        End Property
        
        Public Function IsfldProductRetailReadyDescriptionNull() As Boolean
            Return Me.IsNull(Me.m_dtPRODUCT.fldProductRetailReadyDescriptionColumn)
        End Function
        
        Public Sub SetfldProductRetailReadyDescriptionNull()
            Me(Me.m_dtPRODUCT.fldProductRetailReadyDescriptionColumn) = System.Convert.DBNull
        End Sub
        
        Public Property fldProductRetailReadyPackage() As String
            Get
                Try 
                    Return CType(Me(Me.m_dtPRODUCT.fldProductRetailReadyPackageColumn),String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductRetailReadyPackage' in table 'dtDataTable' is DBNull."& _ 
                            "", e)
                End Try
            End Get
            Set
                Me(Me.m_dtPRODUCT.fldProductRetailReadyPackageColumn) = value
            End Set
        End Property
        
        Public Function IsfldProductRetailReadyPackageNull() As Boolean
            Return Me.IsNull(Me.m_dtPRODUCT.fldProductRetailReadyPackageColumn)
        End Function
        
        Public Sub SetfldProductRetailReadyPackageNull()
            Me(Me.m_dtPRODUCT.fldProductRetailReadyPackageColumn) = System.Convert.DBNull
        End Sub
        
        ''' <summary>
        ''' Integer view of the column. CType from Object converts the stored value, and only
        ''' InvalidCastException is caught, so if a stored number lies outside the Integer range the
        ''' resulting OverflowException propagates unwrapped.
        ''' </summary>
        Public Property fldProductPickedTarget() As Integer
            Get
                Try 
                    Return CType(Me(Me.m_dtPRODUCT.fldProductPickedTargetColumn),Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductPickedTarget' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtPRODUCT.fldProductPickedTargetColumn) = value
            End Set
        End Property
        
        Public Function IsfldProductPickedTargetNull() As Boolean
            Return Me.IsNull(Me.m_dtPRODUCT.fldProductPickedTargetColumn)
        End Function
        
        Public Sub SetfldProductPickedTargetNull()
            Me(Me.m_dtPRODUCT.fldProductPickedTargetColumn) = System.Convert.DBNull
        End Sub
        
        ''' <summary>
        ''' Decimal weight column with the same null contract as the prices. A missing target weight
        ''' has to be detected with IsfldProductPickedTargetWeightNull, because the getter throws
        ''' rather than returning zero.
        ''' </summary>
        Public Property fldProductPickedTargetWeight() As Decimal
            Get
                Try 
                    Return CType(Me(Me.m_dtPRODUCT.fldProductPickedTargetWeightColumn),Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductPickedTargetWeight' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtPRODUCT.fldProductPickedTargetWeightColumn) = value
            End Set
        End Property
        
        Public Function IsfldProductPickedTargetWeightNull() As Boolean
            Return Me.IsNull(Me.m_dtPRODUCT.fldProductPickedTargetWeightColumn)
        End Function
        
        Public Sub SetfldProductPickedTargetWeightNull()
            Me(Me.m_dtPRODUCT.fldProductPickedTargetWeightColumn) = System.Convert.DBNull
        End Sub
        
        Public Property fldProductRetailReadyFixWeight() As Decimal
            Get
                Try 
                    Return CType(Me(Me.m_dtPRODUCT.fldProductRetailReadyFixWeightColumn),Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductRetailReadyFixWeight' in table 'dtDataTable' is DBNull"& _ 
                            ".", e)
                End Try
            End Get
            Set
                Me(Me.m_dtPRODUCT.fldProductRetailReadyFixWeightColumn) = value
            End Set
        End Property
        
        Public Function IsfldProductRetailReadyFixWeightNull() As Boolean
            Return Me.IsNull(Me.m_dtPRODUCT.fldProductRetailReadyFixWeightColumn)
        End Function
        
        Public Sub SetfldProductRetailReadyFixWeightNull()
            Me(Me.m_dtPRODUCT.fldProductRetailReadyFixWeightColumn) = System.Convert.DBNull
        End Sub
        
        ''' <summary>
        ''' Boolean columns carry three states here: True, False and DBNull. The getter only reports
        ''' the first two, so code that needs to know whether the flag was ever set has to call
        ''' IsfldProductPiecesDependentNull first.
        ''' </summary>
        Public Property fldProductPiecesDependent() As Boolean
            Get
                Try 
                    ' CType to Boolean unboxes a stored Boolean; DBNull throws and is wrapped
                    ' below.
                    Return CType(Me(Me.m_dtPRODUCT.fldProductPiecesDependentColumn),Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductPiecesDependent' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtPRODUCT.fldProductPiecesDependentColumn) = value
            End Set
        End Property
        
        Public Function IsfldProductPiecesDependentNull() As Boolean
            Return Me.IsNull(Me.m_dtPRODUCT.fldProductPiecesDependentColumn)
        End Function
        
        ''' <summary>
        ''' Setting a flag to null is different from setting it to False; after this call the getter
        ''' throws instead of returning False.
        ''' </summary>
        Public Sub SetfldProductPiecesDependentNull()
            Me(Me.m_dtPRODUCT.fldProductPiecesDependentColumn) = System.Convert.DBNull
        End Sub
        
        Public Property fldPriceRetailPrice7() As Decimal
            Get
                Try 
                    Return CType(Me(Me.m_dtPRODUCT.fldPriceRetailPrice7Column),Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldPriceRetailPrice7' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtPRODUCT.fldPriceRetailPrice7Column) = value
            End Set
        End Property
        
        Public Function IsfldPriceRetailPrice7Null() As Boolean
            Return Me.IsNull(Me.m_dtPRODUCT.fldPriceRetailPrice7Column)
        End Function
        
        Public Sub SetfldPriceRetailPrice7Null()
            Me(Me.m_dtPRODUCT.fldPriceRetailPrice7Column) = System.Convert.DBNull
        End Sub
        
        Public Property fldPriceRetailPrice8() As Decimal
            Get
                Try 
                    Return CType(Me(Me.m_dtPRODUCT.fldPriceRetailPrice8Column),Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldPriceRetailPrice8' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtPRODUCT.fldPriceRetailPrice8Column) = value
            End Set
        End Property
        
        Public Function IsfldPriceRetailPrice8Null() As Boolean
            Return Me.IsNull(Me.m_dtPRODUCT.fldPriceRetailPrice8Column)
        End Function
        
        Public Sub SetfldPriceRetailPrice8Null()
            Me(Me.m_dtPRODUCT.fldPriceRetailPrice8Column) = System.Convert.DBNull
        End Sub
        
        Public Property fldPriceRetailPrice9() As Decimal
            Get
                Try 
                    Return CType(Me(Me.m_dtPRODUCT.fldPriceRetailPrice9Column),Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldPriceRetailPrice9' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtPRODUCT.fldPriceRetailPrice9Column) = value
            End Set
        End Property
        
        Public Function IsfldPriceRetailPrice9Null() As Boolean
            Return Me.IsNull(Me.m_dtPRODUCT.fldPriceRetailPrice9Column)
        End Function
        
        Public Sub SetfldPriceRetailPrice9Null()
            Me(Me.m_dtPRODUCT.fldPriceRetailPrice9Column) = System.Convert.DBNull
        End Sub
        
        Public Property fldPriceRetailPrice10() As Decimal
            Get
                Try 
                    Return CType(Me(Me.m_dtPRODUCT.fldPriceRetailPrice10Column),Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldPriceRetailPrice10' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtPRODUCT.fldPriceRetailPrice10Column) = value
            End Set
        End Property
        
        Public Function IsfldPriceRetailPrice10Null() As Boolean
            Return Me.IsNull(Me.m_dtPRODUCT.fldPriceRetailPrice10Column)
        End Function
        
        Public Sub SetfldPriceRetailPrice10Null()
            Me(Me.m_dtPRODUCT.fldPriceRetailPrice10Column) = System.Convert.DBNull
        End Sub
        
        Public Property fldProductHideReplenishment() As Boolean
            Get
                Try 
                    Return CType(Me(Me.m_dtPRODUCT.fldProductHideReplenishmentColumn),Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductHideReplenishment' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtPRODUCT.fldProductHideReplenishmentColumn) = value
            End Set
        End Property
        
        Public Function IsfldProductHideReplenishmentNull() As Boolean
            Return Me.IsNull(Me.m_dtPRODUCT.fldProductHideReplenishmentColumn)
        End Function
        
        Public Sub SetfldProductHideReplenishmentNull()
            Me(Me.m_dtPRODUCT.fldProductHideReplenishmentColumn) = System.Convert.DBNull
        End Sub
        
        ''' <summary>
        ''' Example: fldProductWarningDays = 7 stores 7, reads back 7, and
        ''' IsfldProductWarningDaysNull returns False; after SetfldProductWarningDaysNull the same
        ''' read throws StrongTypingException.
        ''' </summary>
        Public Property fldProductWarningDays() As Integer
            Get
                Try 
                    Return CType(Me(Me.m_dtPRODUCT.fldProductWarningDaysColumn),Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductWarningDays' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtPRODUCT.fldProductWarningDaysColumn) = value
            End Set
        End Property
        
        Public Function IsfldProductWarningDaysNull() As Boolean
            Return Me.IsNull(Me.m_dtPRODUCT.fldProductWarningDaysColumn)
        End Function
        
        Public Sub SetfldProductWarningDaysNull()
            Me(Me.m_dtPRODUCT.fldProductWarningDaysColumn) = System.Convert.DBNull
        End Sub
        
        Public Property fldProductFrozen() As Boolean
            Get
                Try 
                    Return CType(Me(Me.m_dtPRODUCT.fldProductFrozenColumn),Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductFrozen' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtPRODUCT.fldProductFrozenColumn) = value
            End Set
        End Property
        
        Public Function IsfldProductFrozenNull() As Boolean
            Return Me.IsNull(Me.m_dtPRODUCT.fldProductFrozenColumn)
        End Function
        
        Public Sub SetfldProductFrozenNull()
            Me(Me.m_dtPRODUCT.fldProductFrozenColumn) = System.Convert.DBNull
        End Sub
        
        Public Property fldProductExport() As Boolean
            Get
                Try 
                    Return CType(Me(Me.m_dtPRODUCT.fldProductExportColumn),Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductExport' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtPRODUCT.fldProductExportColumn) = value
            End Set
        End Property
        
        Public Function IsfldProductExportNull() As Boolean
            Return Me.IsNull(Me.m_dtPRODUCT.fldProductExportColumn)
        End Function
        
        Public Sub SetfldProductExportNull()
            Me(Me.m_dtPRODUCT.fldProductExportColumn) = System.Convert.DBNull
        End Sub
        
        ''' <summary>
        ''' Unlike the properties above, this getter has no Try, and there is no Is...Null or
        ''' Set...Null helper for this column. A DBNull cell therefore raises a plain
        ''' InvalidCastException rather than StrongTypingException.
        ''' </summary>
        Public Property fldMSAShabuShabuGradeID() As Long
            Get
                ' CType from Object to Long unboxes a stored Long; any other numeric type is
                ' converted by VB rules, with OverflowException if it does not fit.
                Return CType(Me(Me.m_dtPRODUCT.fldMSAShabuShabuGradeIDColumn),Long)
            End Get
            Set
                Me(Me.m_dtPRODUCT.fldMSAShabuShabuGradeIDColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Same unguarded read as the grade ID above, so handlers written for StrongTypingException
        ''' do not see a failure from this property.
        ''' </summary>
        Public Property fldMSAYakinikuGradeID() As Long
            Get
                Return CType(Me(Me.m_dtPRODUCT.fldMSAYakinikuGradeIDColumn),Long)
            End Get
            Set
                Me(Me.m_dtPRODUCT.fldMSAYakinikuGradeIDColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Flag with the full null trio again; DBNull here is a third state distinct from False, as
        ''' with the other Boolean columns.
        ''' </summary>
        Public Property ProductIsSynch() As Boolean
            Get
                Try 
                    Return CType(Me(Me.m_dtPRODUCT.ProductIsSynchColumn),Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ProductIsSynch' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtPRODUCT.ProductIsSynchColumn) = value
            End Set
        End Property
        
        Public Function IsProductIsSynchNull() As Boolean
            Return Me.IsNull(Me.m_dtPRODUCT.ProductIsSynchColumn)
        End Function
        
        Public Sub SetProductIsSynchNull()
            Me(Me.m_dtPRODUCT.ProductIsSynchColumn) = System.Convert.DBNull
        End Sub
        
        ''' <summary>
        ''' String column. Callers that want an empty label for a missing value must check
        ''' IsProductLabelNull and substitute it themselves, because the getter throws on DBNull.
        ''' </summary>
        Public Property ProductLabel() As String
            Get
                Try 
                    Return CType(Me(Me.m_dtPRODUCT.ProductLabelColumn),String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ProductLabel' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtPRODUCT.ProductLabelColumn) = value
            End Set
        End Property
        
        Public Function IsProductLabelNull() As Boolean
            Return Me.IsNull(Me.m_dtPRODUCT.ProductLabelColumn)
        End Function
        
        Public Sub SetProductLabelNull()
            Me(Me.m_dtPRODUCT.ProductLabelColumn) = System.Convert.DBNull
        End Sub
        
        ''' <summary>
        ''' Decimal column read and written exactly like the retail prices, including the exception
        ''' on DBNull.
        ''' </summary>
        Public Property ProductMinPrice() As Decimal
            Get
                Try 
                    Return CType(Me(Me.m_dtPRODUCT.ProductMinPriceColumn),Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ProductMinPrice' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtPRODUCT.ProductMinPriceColumn) = value
            End Set
        End Property
        
        Public Function IsProductMinPriceNull() As Boolean
            Return Me.IsNull(Me.m_dtPRODUCT.ProductMinPriceColumn)
        End Function
        
        Public Sub SetProductMinPriceNull()
            Me(Me.m_dtPRODUCT.ProductMinPriceColumn) = System.Convert.DBNull
        End Sub
        
        Public Property ProductPrice2() As Decimal
            Get
                Try 
                    Return CType(Me(Me.m_dtPRODUCT.ProductPrice2Column),Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ProductPrice2' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtPRODUCT.ProductPrice2Column) = value
            End Set
        End Property
        
        Public Function IsProductPrice2Null() As Boolean
            Return Me.IsNull(Me.m_dtPRODUCT.ProductPrice2Column)
        End Function
        
        Public Sub SetProductPrice2Null()
            Me(Me.m_dtPRODUCT.ProductPrice2Column) = System.Convert.DBNull
        End Sub
        
        ''' <summary>
        ''' The free-text columns fldProductCustom4 and fldProductCustom5 share the string null
        ''' rule: a DBNull cell throws on read.
        ''' </summary>
        Public Property fldProductCustom4() As String
            Get
                Try 
                    Return CType(Me(Me.m_dtPRODUCT.fldProductCustom4Column),String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductCustom4' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtPRODUCT.fldProductCustom4Column) = value
            End Set
        End Property
        
        Public Function IsfldProductCustom4Null() As Boolean
            Return Me.IsNull(Me.m_dtPRODUCT.fldProductCustom4Column)
        End Function
        
        Public Sub SetfldProductCustom4Null()
            Me(Me.m_dtPRODUCT.fldProductCustom4Column) = System.Convert.DBNull
        End Sub
        
        Public Property fldProductCustom5() As String
            Get
                Try 
                    Return CType(Me(Me.m_dtPRODUCT.fldProductCustom5Column),String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductCustom5' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtPRODUCT.fldProductCustom5Column) = value
            End Set
        End Property
        
        Public Function IsfldProductCustom5Null() As Boolean
            Return Me.IsNull(Me.m_dtPRODUCT.fldProductCustom5Column)
        End Function
        
        Public Sub SetfldProductCustom5Null()
            Me(Me.m_dtPRODUCT.fldProductCustom5Column) = System.Convert.DBNull
        End Sub
        
        ''' <summary>
        ''' The colour is kept as a String. Nothing here parses or validates it, so any text the
        ''' column accepts is stored and returned as is.
        ''' </summary>
        Public Property ProductPosForeColor() As String
            Get
                Try 
                    Return CType(Me(Me.m_dtPRODUCT.ProductPosForeColorColumn),String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ProductPosForeColor' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtPRODUCT.ProductPosForeColorColumn) = value
            End Set
        End Property
        
        Public Function IsProductPosForeColorNull() As Boolean
            Return Me.IsNull(Me.m_dtPRODUCT.ProductPosForeColorColumn)
        End Function
        
        Public Sub SetProductPosForeColorNull()
            Me(Me.m_dtPRODUCT.ProductPosForeColorColumn) = System.Convert.DBNull
        End Sub
        
        Public Property ProductPosBackColor() As String
            Get
                Try 
                    Return CType(Me(Me.m_dtPRODUCT.ProductPosBackColorColumn),String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ProductPosBackColor' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtPRODUCT.ProductPosBackColorColumn) = value
            End Set
        End Property
        
        Public Function IsProductPosBackColorNull() As Boolean
            Return Me.IsNull(Me.m_dtPRODUCT.ProductPosBackColorColumn)
        End Function
        
        Public Sub SetProductPosBackColorNull()
            Me(Me.m_dtPRODUCT.ProductPosBackColorColumn) = System.Convert.DBNull
        End Sub
        
        ''' <summary>
        ''' Integer position value. A row with DBNull here throws on read, so reading it across many
        ''' rows requires testing IsProductPosSortOrderNull first for each one.
        ''' </summary>
        Public Property ProductPosSortOrder() As Integer
            Get
                Try 
                    Return CType(Me(Me.m_dtPRODUCT.ProductPosSortOrderColumn),Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ProductPosSortOrder' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtPRODUCT.ProductPosSortOrderColumn) = value
            End Set
        End Property
        
        Public Function IsProductPosSortOrderNull() As Boolean
            Return Me.IsNull(Me.m_dtPRODUCT.ProductPosSortOrderColumn)
        End Function
        
        Public Sub SetProductPosSortOrderNull()
            Me(Me.m_dtPRODUCT.ProductPosSortOrderColumn) = System.Convert.DBNull
        End Sub
        
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    Partial Public Class clsDtPRODUCTRowChangeEventArgs
        Inherits EventArgs
        
        ''' <summary>
        ''' Stores the row and the DataRowAction describing what happened to it, such as Add, Change
        ''' or Delete, so an event handler receives the typed row together with the kind of change.
        ''' </summary>
        Public Sub New(ByVal row As clsDrPRODUCT, ByVal action As DataRowAction)
            MyBase.New
            ' Keeps the reference handed in. The event args do not copy the row, so changes made
            ' through Row affect that row itself.
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        ''' <summary>
        ''' Returns the same clsDrPRODUCT passed to the constructor, already typed, so a handler
        ''' needs no cast from DataRow.
        ''' </summary>
        Public ReadOnly Property Row() As clsDrPRODUCT
            Get
                Return Me.eventRow
            End Get
        End Property
        
    End Class
    
End Class
