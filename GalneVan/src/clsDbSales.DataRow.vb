' Strongly typed wrapper for a sales table and its rows, built on ADO.NET's DataTable and DataRow.
' The table class takes each row change and delete notification, lets the base class raise its own
' event first, and then raises a typed event. That event's arguments carry the row, already cast
' to clsDrSales, and the DataRowAction. The row class reads and writes each column through column
' objects that belong to its owning table, which it caches once when the row is built, so every
' accessor depends on the row having been created by a clsDtSales. Columns that may hold DBNull
' have an Is...Null test and a Set...Null writer. Their getters turn the cast failure on DBNull
' into a StrongTypingException, so callers need to test for null before reading.
Partial Public NotInheritable Class clsDbSales
    Partial Public Class clsDtSales
        Inherits Global.System.Data.TypedTableBase(Of clsDrSales)

        ''' <summary>
        ''' Runs after a row has been added, changed, committed or rolled back; calling the base
        ''' first means plain RowChanged handlers run before SalesRowChanged handlers.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            ' SalesRowChangedEvent is the hidden delegate field VB creates for the SalesRowChanged
            ' event; testing it skips building the argument object when nobody is subscribed,
            ' since RaiseEvent would do nothing then anyway.
            If (Not (Me.SalesRowChangedEvent) Is Nothing) Then
                ' The cast holds only while every row in this table is a clsDrSales; a row of any
                ' other type would throw InvalidCastException here, in the middle of the base
                ' event sequence.
                RaiseEvent SalesRowChanged(Me, New clsDtSalesRowChangeEventArgs(CType(e.Row, clsDrSales), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Runs before a change is applied, so handlers still see the row as it was; an exception
        ''' thrown by a handler propagates back to the code that made the change.
        ''' </summary>
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.SalesRowChangingEvent) Is Nothing) Then
                ' Same null-check-then-cast pattern as the changed event, and the same reliance on
                ' every row being a clsDrSales.
                RaiseEvent SalesRowChanging(Me, New clsDtSalesRowChangeEventArgs(CType(e.Row, clsDrSales), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' By now the row is marked Deleted, so reading its current values through the typed
        ''' properties throws DeletedRowInaccessibleException; handlers that need the data should
        ''' subscribe to SalesRowDeleting instead.
        ''' </summary>
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.SalesRowDeletedEvent) Is Nothing) Then
                RaiseEvent SalesRowDeleted(Me, New clsDtSalesRowChangeEventArgs(CType(e.Row, clsDrSales), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Runs before the row is marked deleted, so every column can still be read here.
        ''' </summary>
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.SalesRowDeletingEvent) Is Nothing) Then
                RaiseEvent SalesRowDeleting(Me, New clsDtSalesRowChangeEventArgs(CType(e.Row, clsDrSales), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Removes the row from the collection outright, which is the same as Delete followed by
        ''' AcceptChanges; no pending deletion is left behind, so a later adapter update sends no
        ''' delete for this row.
        ''' </summary>
        Public Sub RemoveSalesRow(ByVal row As clsDrSales)
            Me.Rows.Remove(row)
        End Sub

        ''' <summary>
        ''' All four typed row events use this signature; sender is the table that raises the event.
        ''' </summary>
        Public Delegate Sub SalesRowChangeEventHandler(
            ByVal sender As Object,
            ByVal e As clsDtSalesRowChangeEventArgs)

    End Class

    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Public Class clsDrSales
        Inherits Global.System.Data.DataRow

        ''' <summary>
        ''' Owning typed table, cached at construction so each accessor can reach its column objects
        ''' without casting Me.Table on every call.
        ''' </summary>
        Private m_dtSales As clsDtSales

        ''' <summary>
        ''' Friend, so code outside this assembly cannot call New; rows are made from the builder a
        ''' DataTable supplies when it creates a new row.
        ''' </summary>
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            ' Throws InvalidCastException if the builder comes from a table that is not a
            ' clsDtSales, so this row type cannot belong to any other kind of table.
            Me.m_dtSales = CType(Me.Table, clsDtSales)
        End Sub

        ''' <summary>
        ''' This getter has no DBNull handling and no IsNull helper: a null in this column surfaces
        ''' as the raw InvalidCastException from CType, not as StrongTypingException.
        ''' </summary>
        Public Property fldSaleID() As Long
            Get
                Return CType(Me(Me.m_dtSales.fldSaleIDColumn), Long)
            End Get
            Set(ByVal value As Long)
                ' Writing through the row indexer checks the value against the column's DataType
                ' and raises the table's ColumnChanging and ColumnChanged events; inside BeginEdit
                ' the value stays proposed until EndEdit.
                Me(Me.m_dtSales.fldSaleIDColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Unguarded like fldSaleID: a DBNull here throws InvalidCastException straight from the
        ''' getter.
        ''' </summary>
        Public Property fldSaleDateTime() As Date
            Get
                Return CType(Me(Me.m_dtSales.fldSaleDateTimeColumn), Date)
            End Get
            Set(ByVal value As Date)
                Me(Me.m_dtSales.fldSaleDateTimeColumn) = value
            End Set
        End Property

        Public Property fldOperatorCode() As Short
            Get
                ' Example: if the column holds DBNull, CType(DBNull.Value, Short) throws
                ' InvalidCastException, and the handler below rethrows it as
                ' StrongTypingException; call IsfldOperatorCodeNull first to avoid this.
                Try
                    Return CType(Me(Me.m_dtSales.fldOperatorCodeColumn), Short)
                Catch e As Global.System.InvalidCastException
                    ' Keeps the original exception as InnerException; any InvalidCastException
                    ' from the cast lands here, not only one caused by DBNull.
                    Throw New Global.System.Data.StrongTypingException("The value for column 'fldOperatorCode' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Short)
                Me(Me.m_dtSales.fldOperatorCodeColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Tests the stored value for DBNull through DataRow.IsNull; a Short cannot represent the
        ''' null, so this is the only way to detect it without catching.
        ''' </summary>
        Public Function IsfldOperatorCodeNull() As Boolean
            Return Me.IsNull(Me.m_dtSales.fldOperatorCodeColumn)
        End Function

        ''' <summary>
        ''' Convert.DBNull is DBNull.Value; if the column does not allow nulls, the write fails with
        ''' NoNullAllowedException.
        ''' </summary>
        Public Sub SetfldOperatorCodeNull()
            Me(Me.m_dtSales.fldOperatorCodeColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Unguarded like fldSaleID; there is no null test for this column.
        ''' </summary>
        Public Property fldCustomerID() As Long
            Get
                Return CType(Me(Me.m_dtSales.fldCustomerIDColumn), Long)
            End Get
            Set(ByVal value As Long)
                Me(Me.m_dtSales.fldCustomerIDColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Unguarded Decimal read: a DBNull throws InvalidCastException rather than reading as 0.
        ''' </summary>
        Public Property fldSaleMoneyReceived() As Decimal
            Get
                Return CType(Me(Me.m_dtSales.fldSaleMoneyReceivedColumn), Decimal)
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtSales.fldSaleMoneyReceivedColumn) = value
            End Set
        End Property

        Public Property fldDiscountResonID() As Long
            Get
                ' The getter never substitutes a default, so IsfldDiscountResonIDNull is the way
                ' to tell a missing value from a stored 0.
                Try
                    Return CType(Me(Me.m_dtSales.fldDiscountResonIDColumn), Long)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'fldDiscountResonID' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Long)
                Me(Me.m_dtSales.fldDiscountResonIDColumn) = value
            End Set
        End Property

        Public Function IsfldDiscountResonIDNull() As Boolean
            Return Me.IsNull(Me.m_dtSales.fldDiscountResonIDColumn)
        End Function

        Public Sub SetfldDiscountResonIDNull()
            Me(Me.m_dtSales.fldDiscountResonIDColumn) = Global.System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Nullable Long with the same rule: check IsfldDiscountTypeIDNull before reading.
        ''' </summary>
        Public Property fldDiscountTypeID() As Long
            Get
                Try
                    Return CType(Me(Me.m_dtSales.fldDiscountTypeIDColumn), Long)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'fldDiscountTypeID' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Long)
                Me(Me.m_dtSales.fldDiscountTypeIDColumn) = value
            End Set
        End Property

        Public Function IsfldDiscountTypeIDNull() As Boolean
            Return Me.IsNull(Me.m_dtSales.fldDiscountTypeIDColumn)
        End Function

        Public Sub SetfldDiscountTypeIDNull()
            Me(Me.m_dtSales.fldDiscountTypeIDColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property fldSaleDiscount() As Decimal
            Get
                ' Example: summing fldSaleDiscount over three rows where one holds DBNull throws
                ' on that row instead of counting it as 0, so each row needs an
                ' IsfldSaleDiscountNull check first.
                Try
                    Return CType(Me(Me.m_dtSales.fldSaleDiscountColumn), Decimal)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'fldSaleDiscount' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtSales.fldSaleDiscountColumn) = value
            End Set
        End Property

        Public Function IsfldSaleDiscountNull() As Boolean
            Return Me.IsNull(Me.m_dtSales.fldSaleDiscountColumn)
        End Function

        Public Sub SetfldSaleDiscountNull()
            Me(Me.m_dtSales.fldSaleDiscountColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property fldSaleInvoiceNumber() As String
            Get
                ' Empty string and DBNull are different stored values: an empty string comes back
                ' as is, while DBNull fails the String cast and is rethrown below.
                Try
                    Return CType(Me(Me.m_dtSales.fldSaleInvoiceNumberColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'fldSaleInvoiceNumber' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtSales.fldSaleInvoiceNumberColumn) = value
            End Set
        End Property

        Public Function IsfldSaleInvoiceNumberNull() As Boolean
            Return Me.IsNull(Me.m_dtSales.fldSaleInvoiceNumberColumn)
        End Function

        Public Sub SetfldSaleInvoiceNumberNull()
            Me(Me.m_dtSales.fldSaleInvoiceNumberColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property fldSaleMarkDown() As Decimal
            Get
                ' Decimal with the same null handling as fldSaleDiscount.
                Try
                    Return CType(Me(Me.m_dtSales.fldSaleMarkDownColumn), Decimal)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'fldSaleMarkDown' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtSales.fldSaleMarkDownColumn) = value
            End Set
        End Property

        Public Function IsfldSaleMarkDownNull() As Boolean
            Return Me.IsNull(Me.m_dtSales.fldSaleMarkDownColumn)
        End Function

        Public Sub SetfldSaleMarkDownNull()
            Me(Me.m_dtSales.fldSaleMarkDownColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property fldSaleComputerName() As String
            Get
                ' Nullable string; same distinction between empty string and DBNull as
                ' fldSaleInvoiceNumber.
                Try
                    Return CType(Me(Me.m_dtSales.fldSaleComputerNameColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'fldSaleComputerName' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtSales.fldSaleComputerNameColumn) = value
            End Set
        End Property

        Public Function IsfldSaleComputerNameNull() As Boolean
            Return Me.IsNull(Me.m_dtSales.fldSaleComputerNameColumn)
        End Function

        Public Sub SetfldSaleComputerNameNull()
            Me(Me.m_dtSales.fldSaleComputerNameColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property fldSalesShiftID() As Long
            Get
                ' Nullable Long; read only after IsfldSalesShiftIDNull returns False.
                Try
                    Return CType(Me(Me.m_dtSales.fldSalesShiftIDColumn), Long)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'fldSalesShiftID' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Long)
                Me(Me.m_dtSales.fldSalesShiftIDColumn) = value
            End Set
        End Property

        Public Function IsfldSalesShiftIDNull() As Boolean
            Return Me.IsNull(Me.m_dtSales.fldSalesShiftIDColumn)
        End Function

        Public Sub SetfldSalesShiftIDNull()
            Me(Me.m_dtSales.fldSalesShiftIDColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property fldSaleGrandTotalEx() As Decimal
            Get
                ' Nullable Decimal; DBNull is never read as 0.
                Try
                    Return CType(Me(Me.m_dtSales.fldSaleGrandTotalExColumn), Decimal)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'fldSaleGrandTotalEx' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtSales.fldSaleGrandTotalExColumn) = value
            End Set
        End Property

        Public Function IsfldSaleGrandTotalExNull() As Boolean
            Return Me.IsNull(Me.m_dtSales.fldSaleGrandTotalExColumn)
        End Function

        Public Sub SetfldSaleGrandTotalExNull()
            Me(Me.m_dtSales.fldSaleGrandTotalExColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property fldSaleHoldComment() As String
            Get
                ' Nullable string; check IsfldSaleHoldCommentNull before reading.
                Try
                    Return CType(Me(Me.m_dtSales.fldSaleHoldCommentColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'fldSaleHoldComment' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtSales.fldSaleHoldCommentColumn) = value
            End Set
        End Property

        Public Function IsfldSaleHoldCommentNull() As Boolean
            Return Me.IsNull(Me.m_dtSales.fldSaleHoldCommentColumn)
        End Function

        Public Sub SetfldSaleHoldCommentNull()
            Me(Me.m_dtSales.fldSaleHoldCommentColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property fldSaledHold() As Boolean
            Get
                ' The flag is effectively three-state: DBNull throws here instead of reading as
                ' False, so check IsfldSaledHoldNull before testing it.
                Try
                    Return CType(Me(Me.m_dtSales.fldSaledHoldColumn), Boolean)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'fldSaledHold' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(Me.m_dtSales.fldSaledHoldColumn) = value
            End Set
        End Property

        Public Function IsfldSaledHoldNull() As Boolean
            Return Me.IsNull(Me.m_dtSales.fldSaledHoldColumn)
        End Function

        Public Sub SetfldSaledHoldNull()
            Me(Me.m_dtSales.fldSaledHoldColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property fldSalePostcode() As String
            Get
                ' Nullable string; same empty-versus-DBNull rule as the other string columns.
                Try
                    Return CType(Me(Me.m_dtSales.fldSalePostcodeColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'fldSalePostcode' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtSales.fldSalePostcodeColumn) = value
            End Set
        End Property

        Public Function IsfldSalePostcodeNull() As Boolean
            Return Me.IsNull(Me.m_dtSales.fldSalePostcodeColumn)
        End Function

        Public Sub SetfldSalePostcodeNull()
            Me(Me.m_dtSales.fldSalePostcodeColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property fldSaleComplete() As Boolean
            Get
                ' Three-state like fldSaledHold: a DBNull throws instead of counting as False.
                Try
                    Return CType(Me(Me.m_dtSales.fldSaleCompleteColumn), Boolean)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'fldSaleComplete' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(Me.m_dtSales.fldSaleCompleteColumn) = value
            End Set
        End Property

        Public Function IsfldSaleCompleteNull() As Boolean
            Return Me.IsNull(Me.m_dtSales.fldSaleCompleteColumn)
        End Function

        Public Sub SetfldSaleCompleteNull()
            Me(Me.m_dtSales.fldSaleCompleteColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property fldSaleInTender() As String
            Get
                ' Nullable string; check IsfldSaleInTenderNull first.
                Try
                    Return CType(Me(Me.m_dtSales.fldSaleInTenderColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'fldSaleInTender' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtSales.fldSaleInTenderColumn) = value
            End Set
        End Property

        Public Function IsfldSaleInTenderNull() As Boolean
            Return Me.IsNull(Me.m_dtSales.fldSaleInTenderColumn)
        End Function

        Public Sub SetfldSaleInTenderNull()
            Me(Me.m_dtSales.fldSaleInTenderColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property fldSaleTaxTotal() As Decimal
            Get
                ' Nullable Decimal; DBNull throws rather than reading as 0, which matters when
                ' totalling tax across rows.
                Try
                    Return CType(Me(Me.m_dtSales.fldSaleTaxTotalColumn), Decimal)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'fldSaleTaxTotal' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtSales.fldSaleTaxTotalColumn) = value
            End Set
        End Property

        Public Function IsfldSaleTaxTotalNull() As Boolean
            Return Me.IsNull(Me.m_dtSales.fldSaleTaxTotalColumn)
        End Function

        Public Sub SetfldSaleTaxTotalNull()
            Me(Me.m_dtSales.fldSaleTaxTotalColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property fldSaleExported() As Boolean
            Get
                ' Three-state like the other Boolean columns; check IsfldSaleExportedNull first.
                Try
                    Return CType(Me(Me.m_dtSales.fldSaleExportedColumn), Boolean)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'fldSaleExported' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(Me.m_dtSales.fldSaleExportedColumn) = value
            End Set
        End Property

        Public Function IsfldSaleExportedNull() As Boolean
            Return Me.IsNull(Me.m_dtSales.fldSaleExportedColumn)
        End Function

        Public Sub SetfldSaleExportedNull()
            Me(Me.m_dtSales.fldSaleExportedColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property SaleNotes() As String
            Get
                ' Nullable string; same empty-versus-DBNull distinction.
                Try
                    Return CType(Me(Me.m_dtSales.SaleNotesColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SaleNotes' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtSales.SaleNotesColumn) = value
            End Set
        End Property

        Public Function IsSaleNotesNull() As Boolean
            Return Me.IsNull(Me.m_dtSales.SaleNotesColumn)
        End Function

        Public Sub SetSaleNotesNull()
            Me(Me.m_dtSales.SaleNotesColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property SaleInTenderTimestampUtc() As Date
            Get
                Try
                    ' The value is stored and returned as given, and neither accessor converts it
                    ' to UTC or local time or sets its Kind, so callers have to supply a UTC value
                    ' themselves.
                    Return CType(Me(Me.m_dtSales.SaleInTenderTimestampUtcColumn), Date)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SaleInTenderTimestampUtc' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Date)
                Me(Me.m_dtSales.SaleInTenderTimestampUtcColumn) = value
            End Set
        End Property

        Public Function IsSaleInTenderTimestampUtcNull() As Boolean
            Return Me.IsNull(Me.m_dtSales.SaleInTenderTimestampUtcColumn)
        End Function

        Public Sub SetSaleInTenderTimestampUtcNull()
            Me(Me.m_dtSales.SaleInTenderTimestampUtcColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property TableID() As System.Guid
            Get
                Try
                    ' Absence is marked by DBNull, not Guid.Empty.
                    Return CType(Me(Me.m_dtSales.TableIDColumn), System.Guid)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TableID' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As System.Guid)
                ' Writing Guid.Empty stores a real value, so IsTableIDNull returns False
                ' afterwards; use SetTableIDNull to clear the column.
                Me(Me.m_dtSales.TableIDColumn) = value
            End Set
        End Property

        Public Function IsTableIDNull() As Boolean
            Return Me.IsNull(Me.m_dtSales.TableIDColumn)
        End Function

        Public Sub SetTableIDNull()
            Me(Me.m_dtSales.TableIDColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property LoyaltyCardID() As System.Guid
            Get
                Try
                    ' Same Guid rule as TableID: DBNull marks absence, and Guid.Empty counts as a
                    ' stored value.
                    Return CType(Me(Me.m_dtSales.LoyaltyCardIDColumn), System.Guid)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'LoyaltyCardID' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As System.Guid)
                Me(Me.m_dtSales.LoyaltyCardIDColumn) = value
            End Set
        End Property

        Public Function IsLoyaltyCardIDNull() As Boolean
            Return Me.IsNull(Me.m_dtSales.LoyaltyCardIDColumn)
        End Function

        Public Sub SetLoyaltyCardIDNull()
            Me(Me.m_dtSales.LoyaltyCardIDColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property LastExportError() As String
            Get
                Try
                    ' Nullable string; check IsLastExportErrorNull first.
                    Return CType(Me(Me.m_dtSales.LastExportErrorColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'LastExportError' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtSales.LastExportErrorColumn) = value
            End Set
        End Property

        Public Function IsLastExportErrorNull() As Boolean
            Return Me.IsNull(Me.m_dtSales.LastExportErrorColumn)
        End Function

        Public Sub SetLastExportErrorNull()
            Me(Me.m_dtSales.LastExportErrorColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property SmsOrderID() As Integer
            Get
                Try
                    ' Integer, not Long like the other ID columns, so the column's DataType must
                    ' match for the cast to succeed.
                    Return CType(Me(Me.m_dtSales.SmsOrderIDColumn), Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SmsOrderID' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Integer)
                Me(Me.m_dtSales.SmsOrderIDColumn) = value
            End Set
        End Property

        Public Function IsSmsOrderIDNull() As Boolean
            Return Me.IsNull(Me.m_dtSales.SmsOrderIDColumn)
        End Function

        Public Sub SetSmsOrderIDNull()
            ' Fails with NoNullAllowedException if the column disallows nulls, like every
            ' Set...Null writer here.
            Me(Me.m_dtSales.SmsOrderIDColumn) = Global.System.Convert.DBNull
        End Sub

    End Class

    '''<summary>
    '''Row event argument class
    '''</summary>
    Public Class clsDtSalesRowChangeEventArgs
        Inherits Global.System.EventArgs

        ''' <summary>
        ''' Set only by the constructor and never changed, so the arguments keep the row and action
        ''' as they were when the table raised the event.
        ''' </summary>
        Private eventRow As clsDrSales

        Private eventAction As Global.System.Data.DataRowAction

        ''' <summary>
        ''' Stores both values without checks; the table's event overrides always pass the row from
        ''' the base event.
        ''' </summary>
        Public Sub New(
            ByVal row As clsDrSales, ByVal action As Global.System.Data.DataRowAction)
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        ''' <summary>
        ''' Returns the same row object that is in the table, not a copy, so edits made through it
        ''' change the table.
        ''' </summary>
        Public ReadOnly Property Row() As clsDrSales
            Get
                Return Me.eventRow
            End Get
        End Property

        ''' <summary>
        ''' Tells handlers what happened, for example Add for a new row, Change for an edit, Delete
        ''' for a deletion or Commit after AcceptChanges.
        ''' </summary>
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
End Class
