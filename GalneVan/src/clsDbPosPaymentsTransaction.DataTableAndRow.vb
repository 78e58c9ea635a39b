' Defines a typed ADO.NET table and row pair for POS payment transactions with thirteen columns.
' The columns are keyed by a transaction Guid and hold sale and payment IDs, amounts, receipt and
' reference text, a timestamp and reversal flags. InitClass creates the columns and stores each
' one in a field, while InitVars rebinds those same fields by column name on a table whose columns
' already exist, as Clone does. Rows are built only through NewRowFromBuilder, so every row is a
' clsDrPosPaymentsTransaction that caches its owning table and reads each value through that
' table's column properties. Nullable columns get IsXNull and SetXNull helpers, and their getters
' turn a failed DBNull cast into a StrongTypingException, while the four overridden row events
' raise matching typed events carrying the already-cast row.
Partial Public NotInheritable Class clsDbPosPaymentsTransaction

    Partial Public Class clsDtPosPaymentsTransaction
        Inherits TypedTableBase(Of clsDrPosPaymentsTransaction)

        ''' <summary>
        ''' Each column accessor returns the field assigned by InitClass or InitVars, so it holds
        ''' Nothing until one of those has run on this instance.
        ''' </summary>
        Public ReadOnly Property TransactionReversalColumn As DataColumn
            Get
                Return Me.m_dcTransactionReversal
            End Get
        End Property

        Public ReadOnly Property TransactionReversalOfColumn As DataColumn
            Get
                Return Me.m_dcTransactionReversalOf
            End Get
        End Property

        Public ReadOnly Property TransactionAmountRoundedColumn As DataColumn
            Get
                Return Me.m_dcTransactionAmountRounded
            End Get
        End Property

        ''' <summary>
        ''' Counts every entry in Rows, including rows marked Deleted whose deletion has not yet
        ''' been accepted.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' Indexes Rows directly, so an index outside 0 to Count - 1 throws
        ''' IndexOutOfRangeException; the cast itself holds because NewRowFromBuilder makes every
        ''' row of this type.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As clsDrPosPaymentsTransaction
            Get
                Return CType(Me.Rows(index), clsDrPosPaymentsTransaction)
            End Get
        End Property

        ''' <summary>
        ''' The row must come from this table's NewPosPaymentsTransactionRow and must not already
        ''' belong to a table, or Rows.Add throws. Adding it enforces the not-null columns, so the
        ''' Guid, sale ID, payment ID and amount must be set first.
        ''' </summary>
        Public Overloads Sub AddPosPaymentsTransactionRow(ByVal row As clsDrPosPaymentsTransaction)
            Me.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' Fills the row by position through ItemArray, so the order of the values must match the
        ''' column order built in InitClass. With thirteen values for thirteen columns, the sixth
        ''' value lands in the receipt column and the last in TransactionAmountRounded. The
        ''' value-type parameters always write a value, so to leave TransactionAmount2, the
        ''' timestamp, the reversal flags, TransactionReversalOf or TransactionAmountRounded null,
        ''' build the row with NewPosPaymentsTransactionRow and call the matching SetXNull helper.
        ''' </summary>
        Public Overloads Function AddPosPaymentsTransactionRow(ByVal TransactionGuid As System.Guid, ByVal TransactionSaleID As Long, ByVal TransactionPaymentID As Long, ByVal TransactionAmount As Decimal, ByVal TransactionAmount2 As Decimal, ByVal TransactonReceipt As String, ByVal TransactionRef As String, ByVal TransactionAuthNo As String, ByVal TransactionTimestamp As Date, ByVal TransactionReversed As Boolean, ByVal TransactionReversal As Boolean, ByVal TransactionReversalOf As Guid, ByVal TransactionAmountRounded As Decimal) As clsDrPosPaymentsTransaction
            Dim rowclsDrPosPaymentsTransaction As clsDrPosPaymentsTransaction = CType(Me.NewRow, clsDrPosPaymentsTransaction)
            Dim columnValuesArray() As Object = New Object() {TransactionGuid, TransactionSaleID, TransactionPaymentID, TransactionAmount, TransactionAmount2, TransactonReceipt, TransactionRef, TransactionAuthNo, TransactionTimestamp, TransactionReversed, TransactionReversal, TransactionReversalOf, TransactionAmountRounded}
            rowclsDrPosPaymentsTransaction.ItemArray = columnValuesArray
            ' Rows.Add raises RowChanging and RowChanged with the Add action, so typed handlers
            ' already see the fully populated row.
            Me.Rows.Add(rowclsDrPosPaymentsTransaction)
            Return rowclsDrPosPaymentsTransaction
        End Function

        ''' <summary>
        ''' MyBase.Clone copies the schema into a fresh instance obtained from CreateInstance.
        ''' InitVars then points that copy's column fields at its own columns, looked up by name, so
        ''' the copy's column properties return its own columns.
        ''' </summary>
        Public Overrides Function Clone() As DataTable
            Dim cln As clsDtPosPaymentsTransaction = CType(MyBase.Clone, clsDtPosPaymentsTransaction)
            cln.InitVars()
            Return cln
        End Function

        ''' <summary>
        ''' The base class calls this whenever it needs a new empty instance, as in Clone, so copies
        ''' keep this typed class rather than becoming a plain DataTable.
        ''' </summary>
        Protected Overrides Function CreateInstance() As DataTable
            Return New clsDtPosPaymentsTransaction
        End Function

        ''' <summary>
        ''' Looks the columns up by the FieldName constants, so it only works once columns with
        ''' exactly those names exist. A name with no matching column leaves its field Nothing, and
        ''' the row accessors for that column then fail.
        ''' </summary>
        Friend Sub InitVars()
            Me.m_dcTransactionGuid = MyBase.Columns(FieldNameTransactionGuid)
            Me.m_dcTransactionSaleID = MyBase.Columns(FieldNameTransactionSaleID)
            Me.m_dcTransactionPaymentID = MyBase.Columns(FieldNameTransactionPaymentID)
            Me.m_dcTransactionAmount = MyBase.Columns(FieldNameTransactionAmount)
            Me.m_dcTransactionAmount2 = MyBase.Columns(FieldNameTransactionAmount2)
            Me.m_dcTransactonReceipt = MyBase.Columns(FieldNameTransactonReceipt)
            Me.m_dcTransactionRef = MyBase.Columns(FieldNameTransactionRef)
            Me.m_dcTransactionAuthNo = MyBase.Columns(FieldNameTransactionAuthNo)
            Me.m_dcTransactionTimestamp = MyBase.Columns(FieldNameTransactionTimestamp)
            Me.m_dcTransactionReversed = MyBase.Columns(FieldNameTransactionReversed)
            Me.m_dcTransactionReversal = MyBase.Columns(FieldNameTransactionReversal)
            Me.m_dcTransactionReversalOf = MyBase.Columns(FieldNameTransactionReversalOf)
            Me.m_dcTransactionAmountRounded = MyBase.Columns(FieldNameTransactionAmountRounded)
        End Sub

        ''' <summary>
        ''' Builds the columns in the same order that the positional ItemArray in
        ''' AddPosPaymentsTransactionRow relies on, so reordering them here means reordering that
        ''' array too. Only the Guid, sale ID, payment ID and amount columns reject DBNull. Every
        ''' later column allows it, which is why those columns have IsXNull and SetXNull helpers on
        ''' the row.
        ''' </summary>
        Private Sub InitClass()
            Me.m_dcTransactionGuid = New DataColumn(FieldNameTransactionGuid, GetType(System.Guid), Nothing, System.Data.MappingType.Element)
            Me.m_dcTransactionGuid.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcTransactionGuid)
            Me.m_dcTransactionSaleID = New DataColumn(FieldNameTransactionSaleID, GetType(Long), Nothing, System.Data.MappingType.Element)
            Me.m_dcTransactionSaleID.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcTransactionSaleID)
            Me.m_dcTransactionPaymentID = New DataColumn(FieldNameTransactionPaymentID, GetType(Long), Nothing, System.Data.MappingType.Element)
            Me.m_dcTransactionPaymentID.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcTransactionPaymentID)
            Me.m_dcTransactionAmount = New DataColumn(FieldNameTransactionAmount, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            Me.m_dcTransactionAmount.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcTransactionAmount)
            Me.m_dcTransactionAmount2 = New DataColumn(FieldNameTransactionAmount2, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            Me.m_dcTransactionAmount2.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcTransactionAmount2)
            Me.m_dcTransactonReceipt = New DataColumn(FieldNameTransactonReceipt, GetType(String), Nothing, System.Data.MappingType.Element)
            Me.m_dcTransactonReceipt.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcTransactonReceipt)
            Me.m_dcTransactionRef = New DataColumn(FieldNameTransactionRef, GetType(String), Nothing, System.Data.MappingType.Element)
            Me.m_dcTransactionRef.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcTransactionRef)
            Me.m_dcTransactionAuthNo = New DataColumn(FieldNameTransactionAuthNo, GetType(String), Nothing, System.Data.MappingType.Element)
            Me.m_dcTransactionAuthNo.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcTransactionAuthNo)
            Me.m_dcTransactionTimestamp = New DataColumn(FieldNameTransactionTimestamp, GetType(Date), Nothing, System.Data.MappingType.Element)
            Me.m_dcTransactionTimestamp.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcTransactionTimestamp)
            Me.m_dcTransactionReversed = New DataColumn(FieldNameTransactionReversed, GetType(Boolean), Nothing, System.Data.MappingType.Element)
            Me.m_dcTransactionReversed.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcTransactionReversed)
            Me.m_dcTransactionReversal = New DataColumn(FieldNameTransactionReversal, GetType(Boolean), Nothing, System.Data.MappingType.Element)
            Me.m_dcTransactionReversal.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcTransactionReversal)
            Me.m_dcTransactionReversalOf = New DataColumn(FieldNameTransactionReversalOf, GetType(System.Guid), Nothing, System.Data.MappingType.Element)
            Me.m_dcTransactionReversalOf.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcTransactionReversalOf)
            Me.m_dcTransactionAmountRounded = New DataColumn(FieldNameTransactionAmountRounded, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            Me.m_dcTransactionAmountRounded.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcTransactionAmountRounded)
        End Sub

        ''' <summary>
        ''' Returns a detached row with this table's schema; it is not in Rows until it is passed to
        ''' AddPosPaymentsTransactionRow. No default values are set in InitClass, so its columns
        ''' start as DBNull.
        ''' </summary>
        Public Function NewPosPaymentsTransactionRow() As clsDrPosPaymentsTransaction
            Return CType(Me.NewRow, clsDrPosPaymentsTransaction)
        End Function

        ''' <summary>
        ''' The base NewRow calls this, which is why rows made by NewPosPaymentsTransactionRow, by
        ''' the value overload of AddPosPaymentsTransactionRow and by the base class are all
        ''' clsDrPosPaymentsTransaction.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New clsDrPosPaymentsTransaction(builder)
        End Function

        ''' <summary>
        ''' Lets the base class create arrays typed as clsDrPosPaymentsTransaction, for example for
        ''' the results of a row selection.
        ''' </summary>
        Protected Overrides Function GetRowType() As System.Type
            Return GetType(clsDrPosPaymentsTransaction)
        End Function

        ''' <summary>
        ''' The base handler runs first, and the typed event is raised only when at least one
        ''' handler is attached, with the row already cast. Setting a column on a row that is in the
        ''' table also arrives here, with the Change action.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.PosPaymentsTransactionRowChangedEvent) Is Nothing) Then
                RaiseEvent PosPaymentsTransactionRowChanged(Me, New clsDtPosPaymentsTransactionRowChangeEventArgs(CType(e.Row, clsDrPosPaymentsTransaction), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Raised before the row change takes effect, and it carries the same action as the base
        ''' event.
        ''' </summary>
        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.PosPaymentsTransactionRowChangingEvent) Is Nothing) Then
                RaiseEvent PosPaymentsTransactionRowChanging(Me, New clsDtPosPaymentsTransactionRowChangeEventArgs(CType(e.Row, clsDrPosPaymentsTransaction), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Raised after the row has been marked Deleted, so a handler reading its current values
        ''' gets DeletedRowInaccessibleException.
        ''' </summary>
        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.PosPaymentsTransactionRowDeletedEvent) Is Nothing) Then
                RaiseEvent PosPaymentsTransactionRowDeleted(Me, New clsDtPosPaymentsTransactionRowChangeEventArgs(CType(e.Row, clsDrPosPaymentsTransaction), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Raised before the delete takes effect, while the row's current values can still be read.
        ''' </summary>
        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.PosPaymentsTransactionRowDeletingEvent) Is Nothing) Then
                RaiseEvent PosPaymentsTransactionRowDeleting(Me, New clsDtPosPaymentsTransactionRowChangeEventArgs(CType(e.Row, clsDrPosPaymentsTransaction), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Rows.Remove deletes the row and accepts that change at once. The Deleting and Deleted
        ''' events still fire, but no row in the Deleted state is left in the table afterwards.
        ''' </summary>
        Public Sub RemovePosPaymentsTransactionRow(ByVal row As clsDrPosPaymentsTransaction)
            Me.Rows.Remove(row)
        End Sub

        ''' <summary>
        ''' Shared handler shape for the four typed row events; the argument carries the cast row
        ''' together with the DataRowAction.
        ''' </summary>
        Public Delegate Sub PosPaymentsTransactionRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtPosPaymentsTransactionRowChangeEventArgs)

    End Class

    ''' <summary>
    ''' Strongly typed row whose constructor is Friend, so rows are created through the table's
    ''' NewRowFromBuilder rather than directly by callers.
    ''' </summary>
    Public Class clsDrPosPaymentsTransaction
        Inherits DataRow

        ''' <summary>
        ''' Owning table, cached at construction so every property can reach its column objects
        ''' without casting Table each time.
        ''' </summary>
        Private m_dtPosPaymentsTransaction As clsDtPosPaymentsTransaction

        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            ' The base constructor takes Table from the builder, so this cast succeeds because the
            ' builder comes from clsDtPosPaymentsTransaction.NewRowFromBuilder.
            Me.m_dtPosPaymentsTransaction = CType(Me.Table, clsDtPosPaymentsTransaction)
        End Sub

        ''' <summary>
        ''' There is no try/catch here because the column rejects DBNull once the row is in the
        ''' table. If the indexer yields Nothing, a new default Guid is returned instead of a cast
        ''' being attempted.
        ''' </summary>
        Public Property TransactionGuid() As Guid
            Get
                Dim value As Object = Me(Me.m_dtPosPaymentsTransaction.TransactionGuidColumn)
                If value Is Nothing Then
                    Return New Guid
                End If
                Return CType(value, Guid)
            End Get
            Set(ByVal value As Guid)
                Me(Me.m_dtPosPaymentsTransaction.TransactionGuidColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' This is a not-null column with no null check. On a new row whose ID was never set,
        ''' casting the DBNull throws a plain InvalidCastException, and the same holds for
        ''' TransactionPaymentID and TransactionAmount.
        ''' </summary>
        Public Property TransactionSaleID() As Long
            Get
                Return CType(Me(Me.m_dtPosPaymentsTransaction.TransactionSaleIDColumn), Long)
            End Get
            Set(ByVal value As Long)
                Me(Me.m_dtPosPaymentsTransaction.TransactionSaleIDColumn) = value
            End Set
        End Property

        Public Property TransactionPaymentID() As Long
            Get
                Return CType(Me(Me.m_dtPosPaymentsTransaction.TransactionPaymentIDColumn), Long)
            End Get
            Set(ByVal value As Long)
                Me(Me.m_dtPosPaymentsTransaction.TransactionPaymentIDColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Returns exactly the Decimal stored. Nothing in this class derives
        ''' TransactionAmountRounded from it, so the two columns are written independently.
        ''' </summary>
        Public Property TransactionAmount() As Decimal
            Get
                Return CType(Me(Me.m_dtPosPaymentsTransaction.TransactionAmountColumn), Decimal)
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtPosPaymentsTransaction.TransactionAmountColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' For a nullable column, casting DBNull raises InvalidCastException, which is rethrown as
        ''' StrongTypingException with the original as its inner exception. Callers should therefore
        ''' test IsTransactionAmount2Null first, and the same wrapping repeats in every nullable
        ''' getter below.
        ''' </summary>
        Public Property TransactionAmount2() As Decimal
            Get
                Try
                    Return CType(Me(Me.m_dtPosPaymentsTransaction.TransactionAmount2Column), Decimal)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TransactionAmount2' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtPosPaymentsTransaction.TransactionAmount2Column) = value
            End Set
        End Property

        ''' <summary>
        ''' Returns True when the column holds DBNull, which is also the state of a new row until a
        ''' value is assigned.
        ''' </summary>
        Public Function IsTransactionAmount2Null() As Boolean
            Return Me.IsNull(Me.m_dtPosPaymentsTransaction.TransactionAmount2Column)
        End Function

        ''' <summary>
        ''' Writing DBNull is accepted because InitClass allowed it on this column; the four
        ''' not-null columns have no such helper.
        ''' </summary>
        Public Sub SetTransactionAmount2Null()
            Me(Me.m_dtPosPaymentsTransaction.TransactionAmount2Column) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' An empty string and DBNull are distinct states. Only DBNull makes
        ''' IsTransactonReceiptNull return True and makes this getter throw.
        ''' </summary>
        Public Property TransactonReceipt() As String
            Get
                Try
                    Return CType(Me(Me.m_dtPosPaymentsTransaction.TransactonReceiptColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TransactonReceipt' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtPosPaymentsTransaction.TransactonReceiptColumn) = value
            End Set
        End Property

        Public Function IsTransactonReceiptNull() As Boolean
            Return Me.IsNull(Me.m_dtPosPaymentsTransaction.TransactonReceiptColumn)
        End Function

        Public Sub SetTransactonReceiptNull()
            Me(Me.m_dtPosPaymentsTransaction.TransactonReceiptColumn) = System.Convert.DBNull
        End Sub

        Public Property TransactionRef() As String
            Get
                Try
                    Return CType(Me(Me.m_dtPosPaymentsTransaction.TransactionRefColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TransactionRef' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtPosPaymentsTransaction.TransactionRefColumn) = value
            End Set
        End Property

        Public Function IsTransactionRefNull() As Boolean
            Return Me.IsNull(Me.m_dtPosPaymentsTransaction.TransactionRefColumn)
        End Function

        Public Sub SetTransactionRefNull()
            Me(Me.m_dtPosPaymentsTransaction.TransactionRefColumn) = System.Convert.DBNull
        End Sub

        Public Property TransactionAuthNo() As String
            Get
                Try
                    Return CType(Me(Me.m_dtPosPaymentsTransaction.TransactionAuthNoColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TransactionAuthNo' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtPosPaymentsTransaction.TransactionAuthNoColumn) = value
            End Set
        End Property

        Public Function IsTransactionAuthNoNull() As Boolean
            Return Me.IsNull(Me.m_dtPosPaymentsTransaction.TransactionAuthNoColumn)
        End Function

        Public Sub SetTransactionAuthNoNull()
            Me(Me.m_dtPosPaymentsTransaction.TransactionAuthNoColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' No default timestamp is applied anywhere here, so a row built with
        ''' NewPosPaymentsTransactionRow and never given a timestamp reads as null.
        ''' </summary>
        Public Property TransactionTimestamp() As Date
            Get
                Try
                    Return CType(Me(Me.m_dtPosPaymentsTransaction.TransactionTimestampColumn), Date)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TransactionTimestamp' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Date)
                Me(Me.m_dtPosPaymentsTransaction.TransactionTimestampColumn) = value
            End Set
        End Property

        Public Function IsTransactionTimestampNull() As Boolean
            Return Me.IsNull(Me.m_dtPosPaymentsTransaction.TransactionTimestampColumn)
        End Function

        Public Sub SetTransactionTimestampNull()
            Me(Me.m_dtPosPaymentsTransaction.TransactionTimestampColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' TransactionReversed and TransactionReversal are separate nullable flags. A null flag is
        ''' neither True nor False, so test IsTransactionReversedNull before reading, or the getter
        ''' throws.
        ''' </summary>
        Public Property TransactionReversed() As Boolean
            Get
                Try
                    Return CType(Me(Me.m_dtPosPaymentsTransaction.TransactionReversedColumn), Boolean)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TransactionReversed' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(Me.m_dtPosPaymentsTransaction.TransactionReversedColumn) = value
            End Set
        End Property

        Public Function IsTransactionReversedNull() As Boolean
            Return Me.IsNull(Me.m_dtPosPaymentsTransaction.TransactionReversedColumn)
        End Function

        Public Sub SetTransactionReversedNull()
            Me(Me.m_dtPosPaymentsTransaction.TransactionReversedColumn) = System.Convert.DBNull
        End Sub

        Public Property TransactionReversal() As Boolean
            Get
                Try
                    Return CType(Me(Me.m_dtPosPaymentsTransaction.TransactionReversalColumn), Boolean)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TransactionReversal' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(Me.m_dtPosPaymentsTransaction.TransactionReversalColumn) = value
            End Set
        End Property

        Public Function IsTransactionReversalNull() As Boolean
            Return Me.IsNull(Me.m_dtPosPaymentsTransaction.TransactionReversalColumn)
        End Function

        Public Sub SetTransactionReversalNull()
            Me(Me.m_dtPosPaymentsTransaction.TransactionReversalColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' The Is Nothing check only catches a Nothing value. A null column yields DBNull, which is
        ''' not Nothing, so the cast fails and a StrongTypingException is thrown rather than an
        ''' empty Guid being returned.
        ''' </summary>
        Public Property TransactionReversalOf() As Guid
            Get
                Try
                    Dim value As Object = Me(Me.m_dtPosPaymentsTransaction.TransactionReversalOfColumn)
                    If value Is Nothing Then
                        Return New Guid
                    Else
                        Return CType(value, Guid)
                    End If
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TransactionReversalOf' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Guid)
                Me(Me.m_dtPosPaymentsTransaction.TransactionReversalOfColumn) = value
            End Set
        End Property

        Public Function IsTransactionReversalOfNull() As Boolean
            Return Me.IsNull(Me.m_dtPosPaymentsTransaction.TransactionReversalOfColumn)
        End Function

        ''' <summary>
        ''' Once a Guid has been assigned, calling this is the only way to make
        ''' IsTransactionReversalOfNull True again, because assigning an empty Guid still stores a
        ''' value.
        ''' </summary>
        Public Sub SetTransactionReversalOfNull()
            Me(Me.m_dtPosPaymentsTransaction.TransactionReversalOfColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Follows the same nullable pattern: a row whose rounded amount was never set throws on
        ''' read rather than returning zero.
        ''' </summary>
        Public Property TransactionAmountRounded() As Decimal
            Get
                Try
                    Return CType(Me(Me.m_dtPosPaymentsTransaction.TransactionAmountRoundedColumn), Decimal)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TransactionAmountRounded' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtPosPaymentsTransaction.TransactionAmountRoundedColumn) = value
            End Set
        End Property

        Public Function IsTransactionAmountRoundedNull() As Boolean
            Return Me.IsNull(Me.m_dtPosPaymentsTransaction.TransactionAmountRoundedColumn)
        End Function

        ''' <summary>
        ''' Like the other SetXNull helpers, this writes through the row indexer. On a row already
        ''' in the table, it raises the table's changing and changed events with the Change action.
        ''' </summary>
        Public Sub SetTransactionAmountRoundedNull()
            Me(Me.m_dtPosPaymentsTransaction.TransactionAmountRoundedColumn) = System.Convert.DBNull
        End Sub

    End Class

End Class
