Partial Public NotInheritable Class clsDbPRODUCT

    Partial Public Class clsDtPRODUCT
        Inherits TypedTableBase(Of clsDrPRODUCT)

        ''' <summary>
        ''' This runs for every row delete in this table, including deletes made through
        ''' RemovePRODUCTRow. The base handler runs first, so the untyped RowDeleting event fires
        ''' before the typed one.
        ''' </summary>
        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            ' Because the base call comes first, an untyped RowDeleting handler that throws stops
            ' this method there, so the typed PRODUCTRowDeleting event is never raised for that
            ' delete.
            MyBase.OnRowDeleting(e)
            ' PRODUCTRowDeletingEvent is the delegate field behind the event. It is Nothing while
            ' no handler is attached, so the typed arguments are only built when someone listens.
            If (Not (Me.PRODUCTRowDeletingEvent) Is Nothing) Then
                ' The row is cast to clsDrPRODUCT and e.Action is passed through unchanged. A row
                ' of any other type would raise InvalidCastException from inside the delete.
                RaiseEvent PRODUCTRowDeleting(Me, New clsDtPRODUCTRowChangeEventArgs(CType(e.Row, clsDrPRODUCT), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Rows.Remove deletes the row and accepts that change at once. The row leaves the table
        ''' with no pending delete, so a data adapter update never sends a delete to the database.
        ''' Removing the stored record needs Delete on the row followed by an update, not this
        ''' method.
        ''' </summary>
        Public Sub RemovePRODUCTRow(ByVal row As clsDrPRODUCT)
            ' After this call the row is detached from the table, so its typed properties can no
            ' longer read values from it. Copy any values that are still needed, for logging or
            ' undo, before calling this.
            Me.Rows.Remove(row)
        End Sub

        ''' <summary>
        ''' Handlers receive the table as sender and the affected typed row with its action.
        ''' </summary>
        Public Delegate Sub PRODUCTRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtPRODUCTRowChangeEventArgs)

    End Class

    Partial Public Class clsDrPRODUCT
        Inherits DataRow

        ''' <summary>
        ''' Rows come only from a DataRowBuilder, which the table supplies when it creates or loads
        ''' rows. Friend keeps other assemblies from calling this.
        ''' </summary>
        Friend Sub New(ByVal rb As DataRowBuilder)
            ' The base constructor binds the row to its table and sets up its record, so Me.Table
            ' has a value only after this call. The assignment of m_dtPRODUCT below must stay
            ' after it.
            MyBase.New(rb)
            ' This throws InvalidCastException if the builder's table is not a clsDtPRODUCT.
            m_dtPRODUCT = CType(Me.Table, clsDtPRODUCT)
        End Sub

        ''' <summary>
        ''' Some fields have no IsNull/SetNull pair: this one, the barcode, statement, description,
        ''' the six MSA grade IDs, EnterPieces and UseExpiry. Reading a DBNull value from any of
        ''' them throws InvalidCastException straight from CType.
        ''' </summary>
        Public Property fldProductCode() As String
            Get
                ' Every accessor indexes the row by the cached DataColumn object, not by a name
                ' string. Each read takes the row's default version, which is the proposed value
                ' while an edit is open.
                Return CType(Me(m_dtPRODUCT.fldProductCodeColumn), String)
            End Get
            Set(ByVal value As String)
                ' Writing through the indexer raises the table's column change events. A row that
                ' was Unchanged becomes Modified once any open edit ends, so a later adapter
                ' update sends this value.
                Me(m_dtPRODUCT.fldProductCodeColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' A Long holds any 13-digit EAN, since the largest one, 9,999,999,999,999, is far below
        ''' Long.MaxValue. Leading zeros are dropped, though: 0012345678905 is stored as
        ''' 12345678905. It must be padded back to 13 digits for display or printing.
        ''' </summary>
        Public Property fldProductEANBarcode() As Long
            Get
                ' To restore the dropped zeros, format the number to 13 digits. For example,
                ' 12345678905 with ToString("D13") gives 0012345678905 again.
                Return CType(Me(m_dtPRODUCT.fldProductEANBarcodeColumn), Long)
            End Get
            Set(ByVal value As Long)
                ' Only the numeric value is stored, so the row cannot record how many leading
                ' zeros were scanned. The 12-digit code 012345678905 and the 13-digit
                ' 0012345678905 are both stored as 12345678905.
                Me(m_dtPRODUCT.fldProductEANBarcodeColumn) = value
            End Set
        End Property

        Public Property fldProductGeneralStatement() As String
            Get
                ' This getter has no Try block. A caller that catches StrongTypingException for
                ' DBNull reads will not catch the InvalidCastException raised here.
                Return CType(Me(m_dtPRODUCT.fldProductGeneralStatementColumn), String)
            End Get
            Set(ByVal value As String)
                ' An empty string written here reads back as an empty string. With no SetNull
                ' method, that is the only way this property pair can hold a missing statement
                ' without a later read failing.
                Me(m_dtPRODUCT.fldProductGeneralStatementColumn) = value
            End Set
        End Property

        Public Property fldProductDescription() As String
            Get
                Return CType(Me(m_dtPRODUCT.fldProductDescriptionColumn), String)
            End Get
            Set(ByVal value As String)
                ' If the column has a MaxLength, a longer string makes this assignment throw
                ' rather than being cut down to fit.
                Me(m_dtPRODUCT.fldProductDescriptionColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Nullable fields all follow one rule: call the matching IsNull function before reading,
        ''' because a DBNull value cannot be cast to the field type.
        ''' </summary>
        Public Property fldProductFixWeight() As Decimal
            Get
                ' The indexer read itself does not fail for DBNull. It returns DBNull.Value, and
                ' it is the conversion to Decimal that rejects it, so the Try only needs to cover
                ' that one expression.
                Try
                    ' Decimal keeps the scale it was stored with: 1.500 and 1.5 compare as equal,
                    ' but they format as "1.500" and "1.5".
                    Return CType(Me(m_dtPRODUCT.fldProductFixWeightColumn), Decimal)
                Catch e As InvalidCastException
                    ' Only InvalidCastException is translated here. The cast error is kept as the
                    ' inner exception, so callers can catch StrongTypingException for a DBNull
                    ' read on this or any other guarded field.
                    Throw New StrongTypingException("The value for column 'fldProductFixWeight' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                ' The setter cannot store DBNull. Clearing the value goes through
                ' SetfldProductFixWeightNull.
                Me(m_dtPRODUCT.fldProductFixWeightColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' This returns True only for DBNull. A stored 0 counts as a value.
        ''' </summary>
        Public Function IsfldProductFixWeightNull() As Boolean
            ' IsNull checks the same row version that the getter reads, so for one row at one
            ' moment this test and the getter never disagree about whether a value is present.
            Return Me.IsNull(m_dtPRODUCT.fldProductFixWeightColumn)
        End Function

        ''' <summary>
        ''' After this call, reading fldProductFixWeight throws StrongTypingException until the
        ''' setter stores a number again.
        ''' </summary>
        Public Sub SetfldProductFixWeightNull()
            ' This stores DBNull, not 0, so IsfldProductFixWeightNull becomes True. The write is
            ' refused if the column does not allow nulls.
            Me(m_dtPRODUCT.fldProductFixWeightColumn) = System.Convert.DBNull
        End Sub

        Public Property fldProductMinWeight() As Decimal
            Get
                Try
                    Return CType(Me(m_dtPRODUCT.fldProductMinWeightColumn), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductMinWeight' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                ' MinWeight and MaxWeight are independent columns, and no setter checks that the
                ' minimum stays at or below the maximum. A minimum of 2.5 and a maximum of 1.0 can
                ' both be stored.
                Me(m_dtPRODUCT.fldProductMinWeightColumn) = value
            End Set
        End Property

        Public Function IsfldProductMinWeightNull() As Boolean
            Return Me.IsNull(m_dtPRODUCT.fldProductMinWeightColumn)
        End Function

        Public Sub SetfldProductMinWeightNull()
            Me(m_dtPRODUCT.fldProductMinWeightColumn) = System.Convert.DBNull
        End Sub

        Public Property fldProductMaxWeight() As Decimal
            Get
                Try
                    Return CType(Me(m_dtPRODUCT.fldProductMaxWeightColumn), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductMaxWeight' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(m_dtPRODUCT.fldProductMaxWeightColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Either weight bound may be DBNull while the other holds a number. Code that checks a
        ''' weight against the range must test both IsNull functions before reading either bound.
        ''' </summary>
        Public Function IsfldProductMaxWeightNull() As Boolean
            Return Me.IsNull(m_dtPRODUCT.fldProductMaxWeightColumn)
        End Function

        Public Sub SetfldProductMaxWeightNull()
            Me(m_dtPRODUCT.fldProductMaxWeightColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Short holds -32,768 to 32,767. CType on the stored object converts rather than unboxes,
        ''' so a value beyond that range raises OverflowException. The Catch below does not
        ''' translate that exception.
        ''' </summary>
        Public Property fldProductMSAGrade() As Short
            Get
                Try
                    ' If the stored number has a fraction, the conversion to Short rounds it, with
                    ' halves going to the even number. A stored 3.6 reads as 4 and 2.5 reads as 2.
                    Return CType(Me(m_dtPRODUCT.fldProductMSAGradeColumn), Short)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductMSAGrade' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Short)
                Me(m_dtPRODUCT.fldProductMSAGradeColumn) = value
            End Set
        End Property

        Public Function IsfldProductMSAGradeNull() As Boolean
            Return Me.IsNull(m_dtPRODUCT.fldProductMSAGradeColumn)
        End Function

        Public Sub SetfldProductMSAGradeNull()
            Me(m_dtPRODUCT.fldProductMSAGradeColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' A guarded String field still throws for DBNull. CType to String does not turn DBNull
        ''' into Nothing or an empty string.
        ''' </summary>
        Public Property fldProductHungStyle() As String
            Get
                Try
                    ' No trimming is done. Trailing or leading spaces in the stored text come back
                    ' exactly as they were stored.
                    Return CType(Me(m_dtPRODUCT.fldProductHungStyleColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductHungStyle' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                ' An empty string is stored as a value, so IsfldProductHungStyleNull returns False
                ' for it. A test for a missing style must check both DBNull and the empty string.
                Me(m_dtPRODUCT.fldProductHungStyleColumn) = value
            End Set
        End Property

        Public Function IsfldProductHungStyleNull() As Boolean
            Return Me.IsNull(m_dtPRODUCT.fldProductHungStyleColumn)
        End Function

        Public Sub SetfldProductHungStyleNull()
            Me(m_dtPRODUCT.fldProductHungStyleColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' The six MSA grade ID fields have no null guard. Each one must hold a value before it is
        ''' read.
        ''' </summary>
        Public Property fldMSAGrillGradeID() As Long
            Get
                ' Each of the six cooking grade IDs has its own column and its own property, with
                ' no indexed access across them. Adding another grade means a new column and a new
                ' property pair.
                Return CType(Me(m_dtPRODUCT.fldMSAGrillGradeIDColumn), Long)
            End Get
            Set(ByVal value As Long)
                ' A value of 0 is stored as an ordinary number. Nothing in this row type treats 0
                ' as meaning no grade.
                Me(m_dtPRODUCT.fldMSAGrillGradeIDColumn) = value
            End Set
        End Property

        Public Property fldMSACornGradeID() As Long
            Get
                Return CType(Me(m_dtPRODUCT.fldMSACornGradeIDColumn), Long)
            End Get
            Set(ByVal value As Long)
                Me(m_dtPRODUCT.fldMSACornGradeIDColumn) = value
            End Set
        End Property

        Public Property fldMSARoastGradeID() As Long
            Get
                Return CType(Me(m_dtPRODUCT.fldMSARoastGradeIDColumn), Long)
            End Get
            Set(ByVal value As Long)
                Me(m_dtPRODUCT.fldMSARoastGradeIDColumn) = value
            End Set
        End Property

        Public Property fldMSAStirFryGradeID() As Long
            Get
                Return CType(Me(m_dtPRODUCT.fldMSAStirFryGradeIDColumn), Long)
            End Get
            Set(ByVal value As Long)
                Me(m_dtPRODUCT.fldMSAStirFryGradeIDColumn) = value
            End Set
        End Property

        Public Property fldMSASlowCookGradeID() As Long
            Get
                Return CType(Me(m_dtPRODUCT.fldMSASlowCookGradeIDColumn), Long)
            End Get
            Set(ByVal value As Long)
                Me(m_dtPRODUCT.fldMSASlowCookGradeIDColumn) = value
            End Set
        End Property

        Public Property fldMSAThinSliceGradeID() As Long
            Get
                Return CType(Me(m_dtPRODUCT.fldMSAThinSliceGradeIDColumn), Long)
            End Get
            Set(ByVal value As Long)
                Me(m_dtPRODUCT.fldMSAThinSliceGradeIDColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Without IsfldProductActiveNull, a DBNull flag would surface as an exception, not as
        ''' False.
        ''' </summary>
        Public Property fldProductActive() As Boolean
            Get
                Try
                    ' A caller that wants an unset flag to count as inactive must write Not
                    ' row.IsfldProductActiveNull() AndAlso row.fldProductActive. AndAlso skips the
                    ' getter when the value is DBNull.
                    Return CType(Me(m_dtPRODUCT.fldProductActiveColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductActive' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(m_dtPRODUCT.fldProductActiveColumn) = value
            End Set
        End Property

        Public Function IsfldProductActiveNull() As Boolean
            Return Me.IsNull(m_dtPRODUCT.fldProductActiveColumn)
        End Function

        Public Sub SetfldProductActiveNull()
            Me(m_dtPRODUCT.fldProductActiveColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Unlike Active, Tax and WeightBase, this flag has no null check. A DBNull value here
        ''' throws InvalidCastException.
        ''' </summary>
        Public Property fldProductEnterPieces() As Boolean
            Get
                ' Converting an Object to Boolean in Visual Basic also accepts numbers. A stored 0
                ' reads as False, and any non-zero number, such as 1 or -1, reads as True.
                Return CType(Me(m_dtPRODUCT.fldProductEnterPiecesColumn), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me(m_dtPRODUCT.fldProductEnterPiecesColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Decimal keeps the stored digits exactly, so a price such as 12.95 reads back without
        ''' binary rounding.
        ''' </summary>
        Public Property fldProductPrice() As Decimal
            Get
                Try
                    ' Keep price arithmetic in Decimal. For example, 12.95 * 1.5 gives exactly
                    ' 19.425, and no rounding to cents happens in this getter.
                    Return CType(Me(m_dtPRODUCT.fldProductPriceColumn), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductPrice' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                ' The setter stores the Decimal unchanged, with no rounding to two places, so
                ' 12.999 stays 12.999.
                Me(m_dtPRODUCT.fldProductPriceColumn) = value
            End Set
        End Property

        Public Function IsfldProductPriceNull() As Boolean
            Return Me.IsNull(m_dtPRODUCT.fldProductPriceColumn)
        End Function

        Public Sub SetfldProductPriceNull()
            Me(m_dtPRODUCT.fldProductPriceColumn) = System.Convert.DBNull
        End Sub

        Public Property fldProductUseExpiry() As Boolean
            Get
                Return CType(Me(m_dtPRODUCT.fldProductUseExpiryColumn), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me(m_dtPRODUCT.fldProductUseExpiryColumn) = value
            End Set
        End Property

        Public Property fldProductTareWeight() As Decimal
            Get
                Try
                    ' Tare is stored on its own, and nothing here subtracts it from any weight. A
                    ' net weight is the caller's sum, for example 2.350 - 0.150 = 2.200.
                    Return CType(Me(m_dtPRODUCT.fldProductTareWeightColumn), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductTareWeight' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(m_dtPRODUCT.fldProductTareWeightColumn) = value
            End Set
        End Property

        Public Function IsfldProductTareWeightNull() As Boolean
            Return Me.IsNull(m_dtPRODUCT.fldProductTareWeightColumn)
        End Function

        Public Sub SetfldProductTareWeightNull()
            Me(m_dtPRODUCT.fldProductTareWeightColumn) = System.Convert.DBNull
        End Sub

        Public Property fldProductTypeID() As Integer
            Get
                Try
                    ' Integer holds values up to 2,147,483,647. A larger stored value raises
                    ' OverflowException, which, as with the Short fields, passes through the Catch
                    ' untranslated.
                    Return CType(Me(m_dtPRODUCT.fldProductTypeIDColumn), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductTypeID' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Integer)
                Me(m_dtPRODUCT.fldProductTypeIDColumn) = value
            End Set
        End Property

        Public Function IsfldProductTypeIDNull() As Boolean
            Return Me.IsNull(m_dtPRODUCT.fldProductTypeIDColumn)
        End Function

        Public Sub SetfldProductTypeIDNull()
            Me(m_dtPRODUCT.fldProductTypeIDColumn) = System.Convert.DBNull
        End Sub

        Public Property fldProductTax() As Boolean
            Get
                Try
                    ' DBNull here does not mean False. Any tax calculation must decide what an
                    ' unset flag means, using IsfldProductTaxNull, before it reads this getter.
                    Return CType(Me(m_dtPRODUCT.fldProductTaxColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductTax' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(m_dtPRODUCT.fldProductTaxColumn) = value
            End Set
        End Property

        Public Function IsfldProductTaxNull() As Boolean
            Return Me.IsNull(m_dtPRODUCT.fldProductTaxColumn)
        End Function

        Public Sub SetfldProductTaxNull()
            Me(m_dtPRODUCT.fldProductTaxColumn) = System.Convert.DBNull
        End Sub

        Public Property fldProductWeightBase() As Boolean
            Get
                Try
                    Return CType(Me(m_dtPRODUCT.fldProductWeightBaseColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductWeightBase' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(m_dtPRODUCT.fldProductWeightBaseColumn) = value
            End Set
        End Property

        Public Function IsfldProductWeightBaseNull() As Boolean
            Return Me.IsNull(m_dtPRODUCT.fldProductWeightBaseColumn)
        End Function

        Public Sub SetfldProductWeightBaseNull()
            Me(m_dtPRODUCT.fldProductWeightBaseColumn) = System.Convert.DBNull
        End Sub

        Public Property fldSpecieCode() As Short
            Get
                Try
                    ' This uses the same Short conversion as fldProductMSAGrade. A stored 40000
                    ' raises OverflowException rather than wrapping round to a negative code.
                    Return CType(Me(m_dtPRODUCT.fldSpecieCodeColumn), Short)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldSpecieCode' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Short)
                Me(m_dtPRODUCT.fldSpecieCodeColumn) = value
            End Set
        End Property

        Public Function IsfldSpecieCodeNull() As Boolean
            Return Me.IsNull(m_dtPRODUCT.fldSpecieCodeColumn)
        End Function

        Public Sub SetfldSpecieCodeNull()
            Me(m_dtPRODUCT.fldSpecieCodeColumn) = System.Convert.DBNull
        End Sub

        Public Property fldProductPackage() As String
            Get
                Try
                    Return CType(Me(m_dtPRODUCT.fldProductPackageColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductPackage' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(m_dtPRODUCT.fldProductPackageColumn) = value
            End Set
        End Property

        Public Function IsfldProductPackageNull() As Boolean
            Return Me.IsNull(m_dtPRODUCT.fldProductPackageColumn)
        End Function

        Public Sub SetfldProductPackageNull()
            Me(m_dtPRODUCT.fldProductPackageColumn) = System.Convert.DBNull
        End Sub

        Public Property fldProductGrade() As String
            Get
                Try
                    ' This text grade is a separate column from the numeric fldProductMSAGrade.
                    ' Setting one leaves the other unchanged.
                    Return CType(Me(m_dtPRODUCT.fldProductGradeColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductGrade' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(m_dtPRODUCT.fldProductGradeColumn) = value
            End Set
        End Property

        Public Function IsfldProductGradeNull() As Boolean
            Return Me.IsNull(m_dtPRODUCT.fldProductGradeColumn)
        End Function

        Public Sub SetfldProductGradeNull()
            Me(m_dtPRODUCT.fldProductGradeColumn) = System.Convert.DBNull
        End Sub

        Public Property fldProductAccountingCode() As String
            Get
                Try
                    ' Because the code is held as String, leading zeros survive: 00420 reads back
                    ' as 00420, unlike the numeric barcode.
                    Return CType(Me(m_dtPRODUCT.fldProductAccountingCodeColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductAccountingCode' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(m_dtPRODUCT.fldProductAccountingCodeColumn) = value
            End Set
        End Property

        Public Function IsfldProductAccountingCodeNull() As Boolean
            Return Me.IsNull(m_dtPRODUCT.fldProductAccountingCodeColumn)
        End Function

        Public Sub SetfldProductAccountingCodeNull()
            Me(m_dtPRODUCT.fldProductAccountingCodeColumn) = System.Convert.DBNull
        End Sub

        Public Property fldProductMinLevel() As Decimal
            Get
                Try
                    ' Nothing ties this minimum to fldProductLevel or fldProductMaxLevel2. Stock
                    ' comparisons must allow for any of the three being DBNull and for the bounds
                    ' being out of order.
                    Return CType(Me(m_dtPRODUCT.fldProductMinLevelColumn), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductMinLevel' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(m_dtPRODUCT.fldProductMinLevelColumn) = value
            End Set
        End Property

        Public Function IsfldProductMinLevelNull() As Boolean
            Return Me.IsNull(m_dtPRODUCT.fldProductMinLevelColumn)
        End Function

        Public Sub SetfldProductMinLevelNull()
            Me(m_dtPRODUCT.fldProductMinLevelColumn) = System.Convert.DBNull
        End Sub

        Public Property fldProductValue() As Decimal
            Get
                ' Value, Price and the level fields are stored independently. Nothing in this row
                ' works one out from another, so changing Price leaves Value as it was.
                Try
                    Return CType(Me(m_dtPRODUCT.fldProductValueColumn), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductValue' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(m_dtPRODUCT.fldProductValueColumn) = value
            End Set
        End Property

        Public Function IsfldProductValueNull() As Boolean
            Return Me.IsNull(m_dtPRODUCT.fldProductValueColumn)
        End Function

        Public Sub SetfldProductValueNull()
            Me(m_dtPRODUCT.fldProductValueColumn) = System.Convert.DBNull
        End Sub

        Public Property fldProductLevel() As Decimal
            Get
                Try
                    ' The level is a Decimal, so fractional stock such as 4.75 fits here.
                    ' fldProductPieces, an Integer, cannot hold such an amount.
                    Return CType(Me(m_dtPRODUCT.fldProductLevelColumn), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductLevel' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(m_dtPRODUCT.fldProductLevelColumn) = value
            End Set
        End Property

        Public Function IsfldProductLevelNull() As Boolean
            Return Me.IsNull(m_dtPRODUCT.fldProductLevelColumn)
        End Function

        Public Sub SetfldProductLevelNull()
            Me(m_dtPRODUCT.fldProductLevelColumn) = System.Convert.DBNull
        End Sub

        Public Property fldProductPieces() As Integer
            Get
                Try
                    ' A fractional stored number is rounded by the conversion to Integer, with
                    ' halves going to the even number. 2.5 reads as 2 and 3.5 reads as 4.
                    Return CType(Me(m_dtPRODUCT.fldProductPiecesColumn), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductPieces' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Integer)
                Me(m_dtPRODUCT.fldProductPiecesColumn) = value
            End Set
        End Property

        Public Function IsfldProductPiecesNull() As Boolean
            Return Me.IsNull(m_dtPRODUCT.fldProductPiecesColumn)
        End Function

        Public Sub SetfldProductPiecesNull()
            Me(m_dtPRODUCT.fldProductPiecesColumn) = System.Convert.DBNull
        End Sub

        Public Property fldProductLevelWeight() As Decimal
            Get
                Try
                    ' LevelWeight and Level are separate columns. Storing a weight such as 12.5
                    ' here does not change the amount held in fldProductLevel.
                    Return CType(Me(m_dtPRODUCT.fldProductLevelWeightColumn), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductLevelWeight' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(m_dtPRODUCT.fldProductLevelWeightColumn) = value
            End Set
        End Property

        Public Function IsfldProductLevelWeightNull() As Boolean
            Return Me.IsNull(m_dtPRODUCT.fldProductLevelWeightColumn)
        End Function

        Public Sub SetfldProductLevelWeightNull()
            Me(m_dtPRODUCT.fldProductLevelWeightColumn) = System.Convert.DBNull
        End Sub

        Public Property fldProductMaxLevel2() As Decimal
            Get
                Try
                    Return CType(Me(m_dtPRODUCT.fldProductMaxLevel2Column), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductMaxLevel2' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(m_dtPRODUCT.fldProductMaxLevel2Column) = value
            End Set
        End Property

        Public Function IsfldProductMaxLevel2Null() As Boolean
            Return Me.IsNull(m_dtPRODUCT.fldProductMaxLevel2Column)
        End Function

        Public Sub SetfldProductMaxLevel2Null()
            Me(m_dtPRODUCT.fldProductMaxLevel2Column) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' A DBNull date throws rather than returning Date.MinValue. Test
        ''' IsfldProductLastWarningNull before comparing or formatting the date.
        ''' </summary>
        Public Property fldProductLastWarning() As Date
            Get
                Try
                    ' The full time of day is kept. A warning at 14:30 today is later than
                    ' Date.Today, which is midnight, so comparisons by day need the .Date part of
                    ' this value.
                    Return CType(Me(m_dtPRODUCT.fldProductLastWarningColumn), Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductLastWarning' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Date)
                ' No date written through this setter counts as unset, not even Date.MinValue.
                ' Only SetfldProductLastWarningNull makes IsfldProductLastWarningNull return True
                ' again.
                Me(m_dtPRODUCT.fldProductLastWarningColumn) = value
            End Set
        End Property

        Public Function IsfldProductLastWarningNull() As Boolean
            Return Me.IsNull(m_dtPRODUCT.fldProductLastWarningColumn)
        End Function

        Public Sub SetfldProductLastWarningNull()
            Me(m_dtPRODUCT.fldProductLastWarningColumn) = System.Convert.DBNull
        End Sub

        Public Property fldProductTriger() As Boolean
            Get
                Try
                    Return CType(Me(m_dtPRODUCT.fldProductTrigerColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductTriger' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(m_dtPRODUCT.fldProductTrigerColumn) = value
            End Set
        End Property

        Public Function IsfldProductTrigerNull() As Boolean
            Return Me.IsNull(m_dtPRODUCT.fldProductTrigerColumn)
        End Function

        Public Sub SetfldProductTrigerNull()
            Me(m_dtPRODUCT.fldProductTrigerColumn) = System.Convert.DBNull
        End Sub

        Public Property fldProductNonInventory() As Boolean
            Get
                Try
                    Return CType(Me(m_dtPRODUCT.fldProductNonInventoryColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductNonInventory' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(m_dtPRODUCT.fldProductNonInventoryColumn) = value
            End Set
        End Property

        Public Function IsfldProductNonInventoryNull() As Boolean
            Return Me.IsNull(m_dtPRODUCT.fldProductNonInventoryColumn)
        End Function

        Public Sub SetfldProductNonInventoryNull()
            Me(m_dtPRODUCT.fldProductNonInventoryColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' As with the last warning date, test IsfldProductLastPrintNull first. Reading a DBNull
        ''' value throws instead of yielding a default date.
        ''' </summary>
        Public Property fldProductLastPrint() As Date
            Get
                Try
                    Return CType(Me(m_dtPRODUCT.fldProductLastPrintColumn), Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductLastPrint' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Date)
                Me(m_dtPRODUCT.fldProductLastPrintColumn) = value
            End Set
        End Property

        Public Function IsfldProductLastPrintNull() As Boolean
            Return Me.IsNull(m_dtPRODUCT.fldProductLastPrintColumn)
        End Function

        Public Sub SetfldProductLastPrintNull()
            Me(m_dtPRODUCT.fldProductLastPrintColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' The value is returned as stored text. Any parsing is left to the caller.
        ''' </summary>
        Public Property fldProductLevelDays2() As String
            Get
                Try
                    ' An empty stored string is a value, not DBNull, so IsfldProductLevelDays2Null
                    ' returns False for it. Any parsing must also handle empty or non-numeric
                    ' text.
                    Return CType(Me(m_dtPRODUCT.fldProductLevelDays2Column), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductLevelDays2' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(m_dtPRODUCT.fldProductLevelDays2Column) = value
            End Set
        End Property

        Public Function IsfldProductLevelDays2Null() As Boolean
            Return Me.IsNull(m_dtPRODUCT.fldProductLevelDays2Column)
        End Function

        Public Sub SetfldProductLevelDays2Null()
            ' This and every other SetNull method write through the same indexer as the setters.
            ' They raise the same column change events and mark the row Modified in the same way.
            Me(m_dtPRODUCT.fldProductLevelDays2Column) = System.Convert.DBNull
        End Sub

    End Class

End Class
