' Defines the typed Transaction table nested in clsDbTransaction: one private DataColumn field per
' database column, each exposed through a read-only property, plus a row count and a typed row
' indexer. Three constructors build the table in different ways. The parameterless one names the
' table and runs InitClass inside BeginInit/EndInit. One copies table-level settings from another
' DataTable. The serialization one lets the base class restore the table and then runs InitVars.
' The column properties return whatever their fields hold at the time of the call.
Partial Public NotInheritable Class clsDbTransaction

    Partial Public Class clsDtTransaction
        Inherits TypedTableBase(Of clsDrTransaction)

        'fldTransactionID()
        Private m_dcfldTransactionID As DataColumn
        ''' <summary>
        ''' Each column property here returns its backing field as is, without creating or looking
        ''' the column up. The field starts as Nothing and holds whatever the table's initialization
        ''' assigned to it.
        ''' </summary>
        Public ReadOnly Property fldTransactionIDColumn() As DataColumn
            Get
                Return Me.m_dcfldTransactionID
            End Get
        End Property

        'fldProductCode()
        Private m_dcfldProductCode As DataColumn
        Public ReadOnly Property fldProductCodeColumn() As DataColumn
            Get
                Return Me.m_dcfldProductCode
            End Get
        End Property

        'fldGradeCode()
        Private m_dcfldGradeCode As DataColumn
        Public ReadOnly Property fldGradeCodeColumn() As DataColumn
            Get
                Return Me.m_dcfldGradeCode
            End Get
        End Property

        'fldTransactionFresh()
        Private m_dcfldTransactionFresh As DataColumn
        Public ReadOnly Property fldTransactionFreshColumn() As DataColumn
            Get
                Return Me.m_dcfldTransactionFresh
            End Get
        End Property

        'fldPackageCode()
        Private m_dcfldPackageCode As DataColumn
        Public ReadOnly Property fldPackageCodeColumn() As DataColumn
            Get
                Return Me.m_dcfldPackageCode
            End Get
        End Property

        'fldTransactionDateTime()
        Private m_dcfldTransactionDateTime As DataColumn
        ''' <summary>
        ''' GetStockTransaction sorts on this column in ascending order to pick the oldest
        ''' qualifying row.
        ''' </summary>
        Public ReadOnly Property fldTransactionDateTimeColumn() As DataColumn
            Get
                Return Me.m_dcfldTransactionDateTime
            End Get
        End Property

        'fldTransactionExpiryOffset()
        Private m_dcfldTransactionExpiryOffset As DataColumn
        Public ReadOnly Property fldTransactionExpiryOffsetColumn() As DataColumn
            Get
                Return Me.m_dcfldTransactionExpiryOffset
            End Get
        End Property

        'fldTransactionExpiryDate()
        Private m_dcfldTransactionExpiryDate As DataColumn
        Public ReadOnly Property fldTransactionExpiryDateColumn() As DataColumn
            Get
                Return Me.m_dcfldTransactionExpiryDate
            End Get
        End Property

        'fldTransactionPieces()
        Private m_dcfldTransactionPieces As DataColumn
        Public ReadOnly Property fldTransactionPiecesColumn() As DataColumn
            Get
                Return Me.m_dcfldTransactionPieces
            End Get
        End Property

        'fldTransactionNetWeight()
        Private m_dcfldTransactionNetWeight As DataColumn
        ''' <summary>
        ''' GetStockTransaction filters on this column and requires at least 0.001, so it skips rows
        ''' whose net weight is zero or negative.
        ''' </summary>
        Public ReadOnly Property fldTransactionNetWeightColumn() As DataColumn
            Get
                Return Me.m_dcfldTransactionNetWeight
            End Get
        End Property

        'fldTransactionExport()
        Private m_dcfldTransactionExport As DataColumn
        Public ReadOnly Property fldTransactionExportColumn() As DataColumn
            Get
                Return Me.m_dcfldTransactionExport
            End Get
        End Property

        'fldOperatorCode()
        Private m_dcfldOperatorCode As DataColumn
        Public ReadOnly Property fldOperatorCodeColumn() As DataColumn
            Get
                Return Me.m_dcfldOperatorCode
            End Get
        End Property

        'fldTransactionCarton()
        Private m_dcfldTransactionCarton As DataColumn
        Public ReadOnly Property fldTransactionCartonColumn() As DataColumn
            Get
                Return Me.m_dcfldTransactionCarton
            End Get
        End Property

        'fldProductEAN()
        Private m_dcfldProductEAN As DataColumn
        Public ReadOnly Property fldProductEANColumn() As DataColumn
            Get
                Return Me.m_dcfldProductEAN
            End Get
        End Property

        'fldTransactionStateID()
        Private m_dcfldTransactionStateID As DataColumn
        Public ReadOnly Property fldTransactionStateIDColumn() As DataColumn
            Get
                Return Me.m_dcfldTransactionStateID
            End Get
        End Property

        'fldTransactionSold()
        Private m_dcfldTransactionSold As DataColumn
        ''' <summary>
        ''' GetStockTransaction treats both DBNull and false in this column as unsold.
        ''' </summary>
        Public ReadOnly Property fldTransactionSoldColumn() As DataColumn
            Get
                Return Me.m_dcfldTransactionSold
            End Get
        End Property

        'fldTransactionPC()
        Private m_dcfldTransactionPC As DataColumn
        Public ReadOnly Property fldTransactionPCColumn() As DataColumn
            Get
                Return Me.m_dcfldTransactionPC
            End Get
        End Property

        'fldBatchID()
        Private m_dcfldBatchID As DataColumn
        Public ReadOnly Property fldBatchIDColumn() As DataColumn
            Get
                Return Me.m_dcfldBatchID
            End Get
        End Property

        'fldTrasnactionMark()
        Private m_dcfldTrasnactionMark As DataColumn
        ''' <summary>
        ''' The fldTrasnactionMark and fldTrasnactionNote spellings must match the names in the SQL
        ''' text and in the parameter helpers exactly. Both commands and in-memory filters address
        ''' these columns by name.
        ''' </summary>
        Public ReadOnly Property fldTrasnactionMarkColumn() As DataColumn
            Get
                Return Me.m_dcfldTrasnactionMark
            End Get
        End Property

        'fldTrasnactionNote()
        Private m_dcfldTrasnactionNote As DataColumn
        Public ReadOnly Property fldTrasnactionNoteColumn() As DataColumn
            Get
                Return Me.m_dcfldTrasnactionNote
            End Get
        End Property

        'fldTransactionSupplier()
        Private m_dcfldTransactionSupplier As DataColumn
        Public ReadOnly Property fldTransactionSupplierColumn() As DataColumn
            Get
                Return Me.m_dcfldTransactionSupplier
            End Get
        End Property

        'fldTransactionPrice()
        Private m_dcfldTransactionPrice As DataColumn
        Public ReadOnly Property fldTransactionPriceColumn() As DataColumn
            Get
                Return Me.m_dcfldTransactionPrice
            End Get
        End Property

        'fldTransactionCustomer()
        Private m_dcfldTransactionCustomer As DataColumn
        Public ReadOnly Property fldTransactionCustomerColumn() As DataColumn
            Get
                Return Me.m_dcfldTransactionCustomer
            End Get
        End Property

        'fldTransactionTareWeight()
        Private m_dcfldTransactionTareWeight As DataColumn
        Public ReadOnly Property fldTransactionTareWeightColumn() As DataColumn
            Get
                Return Me.m_dcfldTransactionTareWeight
            End Get
        End Property

        'fldExternalSerial() Column
        Private m_dcfldExternalSerial As DataColumn
        Public ReadOnly Property fldExternalSerialColumn() As DataColumn
            Get
                Return Me.m_dcfldExternalSerial
            End Get
        End Property

        'fldIsProcessed()
        Private m_dcfldIsProcessed As DataColumn
        Public ReadOnly Property fldIsProcessedColumn() As DataColumn
            Get
                Return Me.m_dcfldIsProcessed
            End Get
        End Property

        'fldTransactionActualWeight()
        Private m_dcfldTransactionActualWeight As DataColumn
        Public ReadOnly Property fldTransactionActualWeightColumn() As DataColumn
            Get
                Return Me.m_dcfldTransactionActualWeight
            End Get
        End Property

        ''' <summary>
        ''' Counts every entry in Rows, including rows marked Deleted that have not yet been
        ''' accepted. The result can therefore be larger than the number of rows a DataView over the
        ''' table shows.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' Gives typed access by position. An index outside 0 to Count-1 throws from the Rows
        ''' collection. A row of any other type would fail the CType with an InvalidCastException.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As clsDrTransaction
            Get
                Return CType(Me.Rows(index), clsDrTransaction)
            End Get
        End Property

        Public Event TransactionRowChanging As TransactionRowChangeEventHandler
        Public Event TransactionRowChanged As TransactionRowChangeEventHandler

        ''' <summary>
        ''' Builds a table with its schema. The name is set first. InitClass then runs between
        ''' BeginInit and EndInit, so the schema setup is treated as one initialization that the
        ''' table settles at EndInit.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.TableName = "Transaction"
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Copies table-level settings only; no columns or rows are created or copied here. The
        ''' table argument must belong to a DataSet, because table.DataSet is read in each of the
        ''' three comparisons below.
        ''' </summary>
        Friend Sub New(ByVal table As DataTable)
            MyBase.New()
            Me.TableName = table.TableName
            ' CaseSensitive, Locale and Namespace are set only when they differ from the owning
            ' DataSet's values. A setting that matches the DataSet therefore keeps following the
            ' DataSet instead of being pinned on this table.
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            ' Locales are compared by their ToString form, so two separate CultureInfo objects for
            ' the same culture count as equal and nothing is copied.
            If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
                Me.Locale = table.Locale
            End If
            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If
            ' Prefix and MinimumCapacity are copied unconditionally, whatever the DataSet holds.
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub

        ''' <summary>
        ''' On the deserialization path the base constructor restores the table from info. InitVars
        ''' runs afterward, since this path never calls InitClass.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Me.InitVars()
        End Sub

    End Class

End Class
