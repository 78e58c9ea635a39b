' Defines a strongly typed table and row for transaction records on top of the ADO.NET DataTable
' and DataRow. InitClass creates 27 typed columns and keeps each one in a field. InitVars looks
' the same columns up again by name, which a cloned table needs. The table creates rows of type
' clsDrTransaction through NewRowFromBuilder. Each row holds its owning table and reads and writes
' its cells through that table's column objects. For nullable columns the row adds IsXxxNull and
' SetXxxNull pairs, and their getters turn a DBNull cast failure into a StrongTypingException.
Imports SysDataColumn = System.Data.DataColumn
Imports SysDataRow = System.Data.DataRow
Imports SysDataRowBuilder = System.Data.DataRowBuilder
Imports SysDataRowChangeEventArgs = System.Data.DataRowChangeEventArgs
Imports SysInvalidCastException = System.InvalidCastException
Imports SysStrongTypingException = System.Data.StrongTypingException
Imports SysConvert = System.Convert

Partial Public NotInheritable Class clsDbTransaction
#Region ".........XSD Derived Elements..........."
    Partial Public Class clsDtTransaction
        Inherits Global.System.Data.TypedTableBase(Of clsDrTransaction)

        ''' <summary>
        ''' Raised from OnRowDeleting before the row is deleted, with the row already cast to
        ''' clsDrTransaction; handlers can still read its current values here.
        ''' </summary>
        Public Event TransactionRowDeleting As TransactionRowChangeEventHandler

        ''' <summary>
        ''' Raised from OnRowDeleted after the row has been marked deleted, so handlers get the same
        ''' typed row but it is no longer in the Modified or Unchanged state.
        ''' </summary>
        Public Event TransactionRowDeleted As TransactionRowChangeEventHandler

        ''' <summary>
        ''' Rows.Remove deletes the row and drops it from the collection without keeping a pending
        ''' deletion, so a later update has no Deleted row to send; call Delete on the row instead
        ''' when the change must be tracked. It throws if the row does not belong to this table.
        ''' </summary>
        Public Overloads Sub RemoveTransactionRow(ByVal row As clsDrTransaction)
            Me.Rows.Remove(row)
        End Sub

        ''' <summary>
        ''' Attaches a row that was usually built with NewTransactionRow and then filled through its
        ''' properties. The add is checked against AllowDBNull, so it fails with
        ''' NoNullAllowedException if any of the 12 required columns is still DBNull, for example a
        ''' row where only fldTransactionID was set.
        ''' </summary>
        Public Overloads Sub AddTransactionRow(ByVal row As clsDrTransaction)
            Me.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' Creates, fills and attaches a row in one call. Every parameter is required, and the
        ''' nullable columns take value-type arguments here, so this overload cannot leave
        ''' fldProductEAN, fldBatchID or similar columns as DBNull. To do that, build the row with
        ''' NewTransactionRow, set only some fields and call the row-taking overload.
        ''' </summary>
        Public Overloads Function AddTransactionRow( _
                    ByVal fldTransactionID As Long, _
                    ByVal fldProductCode As String, _
                    ByVal fldGradeCode As String, _
                    ByVal fldTransactionFresh As Boolean, _
                    ByVal fldPackageCode As String, _
                    ByVal fldTransactionDateTime As Date, _
                    ByVal fldTransactionExpiryOffset As Integer, _
                    ByVal fldTransactionExpiryDate As Date, _
                    ByVal fldTransactionPieces As Integer, _
                    ByVal fldTransactionNetWeight As Decimal, _
                    ByVal fldTransactionExport As Boolean, _
                    ByVal fldOperatorCode As Short, _
                    ByVal fldTransactionCarton As Boolean, _
                    ByVal fldProductEAN As Long, _
                    ByVal fldTransactionStateID As Long, _
                    ByVal fldTransactionSold As Boolean, _
                    ByVal fldTransactionPC As String, _
                    ByVal fldBatchID As Long, _
                    ByVal fldTrasnactionMark As Boolean, _
                    ByVal fldTrasnactionNote As String, _
                    ByVal fldTransactionSupplier As String, _
                    ByVal fldTransactionPrice As Decimal, _
                    ByVal fldTransactionCustomer As String, _
                    ByVal fldTransactionTareWeight As Decimal, _
                    ByVal fldExternalSerial As String, _
                    ByVal fldIsProcessed As Boolean, _
                    ByVal fldTransactionActualWeight As Decimal) As clsDrTransaction
            ' NewRow goes through NewRowFromBuilder, which is why the result can be cast to
            ' clsDrTransaction.
            Dim rowclsDrTransaction As clsDrTransaction = CType(Me.NewRow, clsDrTransaction)
            ' The array is matched to columns by position, not by name. Its order must be the
            ' order in which InitClass adds the columns. If two entries are swapped, for example
            ' pieces at index 8 and net weight at index 9, values land in the wrong columns or
            ' fail conversion to the column type.
            Dim columnValuesArray() As Object = New Object() { _
                    fldTransactionID, _
                    fldProductCode, _
                    fldGradeCode, _
                    fldTransactionFresh, _
                    fldPackageCode, _
                    fldTransactionDateTime, _
                    fldTransactionExpiryOffset, _
                    fldTransactionExpiryDate, _
                    fldTransactionPieces, _
                    fldTransactionNetWeight, _
                    fldTransactionExport, _
                    fldOperatorCode, _
                    fldTransactionCarton, _
                    fldProductEAN, _
                    fldTransactionStateID, _
                    fldTransactionSold, _
                    fldTransactionPC, _
                    fldBatchID, _
                    fldTrasnactionMark, _
                    fldTrasnactionNote, _
                    fldTransactionSupplier, _
                    fldTransactionPrice, _
                    fldTransactionCustomer, _
                    fldTransactionTareWeight, _
                    fldExternalSerial, _
                    fldIsProcessed, _
                    fldTransactionActualWeight}
            ' Assigning ItemArray converts each element to its column's DataType. A value that
            ' cannot be converted raises an ArgumentException naming the column, and the row is
            ' not added.
            rowclsDrTransaction.ItemArray = columnValuesArray
            ' The row is added only after all values are set, so the non-null checks see the
            ' complete row.
            Me.Rows.Add(rowclsDrTransaction)
            Return rowclsDrTransaction
        End Function

        ''' <summary>
        ''' The base Clone copies the schema into a new instance made by CreateInstance. The column
        ''' fields of that instance are not yet bound to its own columns, so InitVars is called to
        ''' look them up by name before the row properties are used.
        ''' </summary>
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As clsDtTransaction = CType(MyBase.Clone, clsDtTransaction)
            cln.InitVars()
            Return cln
        End Function

        ''' <summary>
        ''' Lets the base class create copies of the right type, so the cast to clsDtTransaction in
        ''' Clone succeeds.
        ''' </summary>
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New clsDtTransaction()
        End Function

        ''' <summary>
        ''' Rebinds every column field by name from the columns already in the collection.
        ''' DataColumnCollection returns Nothing for a name it does not hold, so a table without one
        ''' of these columns leaves that field as Nothing. Every row property using it then fails.
        ''' </summary>
        Friend Sub InitVars()
            Me.m_dcfldTransactionID = MyBase.Columns(FieldNamefldTransactionID)
            Me.m_dcfldProductCode = MyBase.Columns(FieldNamefldProductCode)
            Me.m_dcfldGradeCode = MyBase.Columns(FieldNamefldGradeCode)
            Me.m_dcfldTransactionFresh = MyBase.Columns(FieldNamefldTransactionFresh)
            Me.m_dcfldPackageCode = MyBase.Columns(FieldNamefldPackageCode)
            Me.m_dcfldTransactionDateTime = MyBase.Columns(FieldNamefldTransactionDateTime)
            Me.m_dcfldTransactionExpiryOffset = MyBase.Columns(FieldNamefldTransactionExpiryOffset)
            Me.m_dcfldTransactionExpiryDate = MyBase.Columns(FieldNamefldTransactionExpiryDate)
            Me.m_dcfldTransactionPieces = MyBase.Columns(FieldNamefldTransactionPieces)
            Me.m_dcfldTransactionNetWeight = MyBase.Columns(FieldNamefldTransactionNetWeight)
            Me.m_dcfldTransactionExport = MyBase.Columns(FieldNamefldTransactionExport)
            Me.m_dcfldOperatorCode = MyBase.Columns(FieldNamefldOperatorCode)
            Me.m_dcfldTransactionCarton = MyBase.Columns(FieldNamefldTransactionCarton)
            Me.m_dcfldProductEAN = MyBase.Columns(FieldNamefldProductEAN)
            Me.m_dcfldTransactionStateID = MyBase.Columns(FieldNamefldTransactionStateID)
            Me.m_dcfldTransactionSold = MyBase.Columns(FieldNamefldTransactionSold)
            Me.m_dcfldTransactionPC = MyBase.Columns(FieldNamefldTransactionPC)
            Me.m_dcfldBatchID = MyBase.Columns(FieldNamefldBatchID)
            Me.m_dcfldTrasnactionMark = MyBase.Columns(FieldNamefldTrasnactionMark)
            Me.m_dcfldTrasnactionNote = MyBase.Columns(FieldNamefldTrasnactionNote)
            Me.m_dcfldTransactionSupplier = MyBase.Columns(FieldNamefldTransactionSupplier)
            Me.m_dcfldTransactionPrice = MyBase.Columns(FieldNamefldTransactionPrice)
            Me.m_dcfldTransactionCustomer = MyBase.Columns(FieldNamefldTransactionCustomer)
            Me.m_dcfldTransactionTareWeight = MyBase.Columns(FieldNamefldTransactionTareWeight)
            Me.m_dcfldExternalSerial = MyBase.Columns(FieldNamefldExternalSerial)
            Me.m_dcfldIsProcessed = MyBase.Columns(FieldNamefldIsProcessed)
            Me.m_dcfldTransactionActualWeight = MyBase.Columns(FieldNamefldTransactionActualWeight)
        End Sub

        ''' <summary>
        ''' Builds the schema. The order of the Add calls fixes each column's index, and
        ''' AddTransactionRow relies on that order. Twelve columns forbid DBNull: the first eight,
        ''' then net weight, export, operator code and carton. The other 15 columns accept it:
        ''' pieces and everything from fldProductEAN onward. MappingType.Element makes each column
        ''' serialize as a child XML element of the row.
        ''' </summary>
        Private Sub InitClass()
            Me.m_dcfldTransactionID = New SysDataColumn(FieldNamefldTransactionID, GetType(Long), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldTransactionID.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcfldTransactionID)
            Me.m_dcfldProductCode = New SysDataColumn(FieldNamefldProductCode, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldProductCode.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcfldProductCode)
            Me.m_dcfldGradeCode = New SysDataColumn(FieldNamefldGradeCode, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldGradeCode.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcfldGradeCode)
            Me.m_dcfldTransactionFresh = New SysDataColumn(FieldNamefldTransactionFresh, GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldTransactionFresh.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcfldTransactionFresh)
            Me.m_dcfldPackageCode = New SysDataColumn(FieldNamefldPackageCode, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldPackageCode.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcfldPackageCode)
            Me.m_dcfldTransactionDateTime = New SysDataColumn(FieldNamefldTransactionDateTime, GetType(Date), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldTransactionDateTime.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcfldTransactionDateTime)
            Me.m_dcfldTransactionExpiryOffset = New SysDataColumn(FieldNamefldTransactionExpiryOffset, GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldTransactionExpiryOffset.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcfldTransactionExpiryOffset)
            Me.m_dcfldTransactionExpiryDate = New SysDataColumn(FieldNamefldTransactionExpiryDate, GetType(Date), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldTransactionExpiryDate.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcfldTransactionExpiryDate)
            Me.m_dcfldTransactionPieces = New SysDataColumn(FieldNamefldTransactionPieces, GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldTransactionPieces.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcfldTransactionPieces)
            Me.m_dcfldTransactionNetWeight = New SysDataColumn(FieldNamefldTransactionNetWeight, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldTransactionNetWeight.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcfldTransactionNetWeight)
            Me.m_dcfldTransactionExport = New SysDataColumn(FieldNamefldTransactionExport, GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldTransactionExport.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcfldTransactionExport)
            Me.m_dcfldOperatorCode = New SysDataColumn(FieldNamefldOperatorCode, GetType(Short), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldOperatorCode.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcfldOperatorCode)
            Me.m_dcfldTransactionCarton = New SysDataColumn(FieldNamefldTransactionCarton, GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldTransactionCarton.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcfldTransactionCarton)
            Me.m_dcfldProductEAN = New SysDataColumn(FieldNamefldProductEAN, GetType(Long), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldProductEAN.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcfldProductEAN)
            Me.m_dcfldTransactionStateID = New SysDataColumn(FieldNamefldTransactionStateID, GetType(Long), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldTransactionStateID.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcfldTransactionStateID)
            Me.m_dcfldTransactionSold = New SysDataColumn(FieldNamefldTransactionSold, GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldTransactionSold.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcfldTransactionSold)
            Me.m_dcfldTransactionPC = New SysDataColumn(FieldNamefldTransactionPC, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldTransactionPC.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcfldTransactionPC)
            Me.m_dcfldBatchID = New SysDataColumn(FieldNamefldBatchID, GetType(Long), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldBatchID.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcfldBatchID)
            Me.m_dcfldTrasnactionMark = New SysDataColumn(FieldNamefldTrasnactionMark, GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldTrasnactionMark.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcfldTrasnactionMark)
            Me.m_dcfldTrasnactionNote = New SysDataColumn(FieldNamefldTrasnactionNote, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldTrasnactionNote.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcfldTrasnactionNote)
            Me.m_dcfldTransactionSupplier = New SysDataColumn(FieldNamefldTransactionSupplier, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldTransactionSupplier.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcfldTransactionSupplier)
            Me.m_dcfldTransactionPrice = New SysDataColumn(FieldNamefldTransactionPrice, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldTransactionPrice.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcfldTransactionPrice)
            Me.m_dcfldTransactionCustomer = New SysDataColumn(FieldNamefldTransactionCustomer, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldTransactionCustomer.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcfldTransactionCustomer)
            Me.m_dcfldTransactionTareWeight = New SysDataColumn(FieldNamefldTransactionTareWeight, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldTransactionTareWeight.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcfldTransactionTareWeight)
            Me.m_dcfldExternalSerial = New SysDataColumn(FieldNamefldExternalSerial, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldExternalSerial.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcfldExternalSerial)
            Me.m_dcfldIsProcessed = New SysDataColumn(FieldNamefldIsProcessed, GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldIsProcessed.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcfldIsProcessed)
            Me.m_dcfldTransactionActualWeight = New SysDataColumn(FieldNamefldTransactionActualWeight, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldTransactionActualWeight.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcfldTransactionActualWeight)
        End Sub

        ''' <summary>
        ''' Returns a detached row with every column at DBNull, since no defaults are set in
        ''' InitClass. It joins the table only through AddTransactionRow, and required columns must
        ''' be filled before that call.
        ''' </summary>
        Public Function NewTransactionRow() As clsDrTransaction
            Return CType(Me.NewRow, clsDrTransaction)
        End Function

        ''' <summary>
        ''' Override that makes every row this table creates a clsDrTransaction. The casts in NewRow
        ''' and in the On* event overrides depend on it.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As SysDataRowBuilder) As SysDataRow
            Return New clsDrTransaction(builder)
        End Function

        ''' <summary>
        ''' Reports the typed row class to the base table, which uses it when it needs arrays of
        ''' rows of the right type.
        ''' </summary>
        Protected Overrides Function GetRowType() As System.Type
            Return GetType(clsDrTransaction)
        End Function

        ''' <summary>
        ''' The base call runs first, so handlers of the untyped RowChanged event run before
        ''' handlers of the typed event. The check on the event's backing field skips building the
        ''' typed event arguments when nobody has subscribed.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As SysDataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.TransactionRowChangedEvent) Is Nothing) Then
                RaiseEvent TransactionRowChanged(Me, New clsDtTransactionRowChangeEventArgs(CType(e.Row, clsDrTransaction), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Same pattern as OnRowChanged, but raised before the change is committed. A handler that
        ''' throws here stops the change.
        ''' </summary>
        Protected Overrides Sub OnRowChanging(ByVal e As SysDataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.TransactionRowChangingEvent) Is Nothing) Then
                RaiseEvent TransactionRowChanging(Me, New clsDtTransactionRowChangeEventArgs(CType(e.Row, clsDrTransaction), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Base handlers run first, then the typed TransactionRowDeleted event gets the deleted
        ''' row.
        ''' </summary>
        Protected Overrides Sub OnRowDeleted(ByVal e As SysDataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.TransactionRowDeletedEvent) Is Nothing) Then
                RaiseEvent TransactionRowDeleted(Me, New clsDtTransactionRowChangeEventArgs(CType(e.Row, clsDrTransaction), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Base handlers run first, then the typed TransactionRowDeleting event. A handler that
        ''' throws prevents the deletion.
        ''' </summary>
        Protected Overrides Sub OnRowDeleting(ByVal e As SysDataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.TransactionRowDeletingEvent) Is Nothing) Then
                RaiseEvent TransactionRowDeleting(Me, New clsDtTransactionRowChangeEventArgs(CType(e.Row, clsDrTransaction), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Shared signature for all four typed row events, carrying the sender table and the row
        ''' already cast to clsDrTransaction.
        ''' </summary>
        Public Delegate Sub TransactionRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtTransactionRowChangeEventArgs)

    End Class

    Partial Public Class clsDrTransaction
        Inherits SysDataRow

        ''' <summary>
        ''' Called only through NewRowFromBuilder, so Me.Table is this class's table type. The
        ''' cached reference gives every property quick access to the column objects bound by
        ''' InitClass or InitVars.
        ''' </summary>
        Friend Sub New(ByVal rb As SysDataRowBuilder)
            MyBase.New(rb)
            Me.m_dtTransaction = CType(Me.Table, clsDtTransaction)
        End Sub

        ''' <summary>
        ''' Reads the cell by its DataColumn object rather than by name or index. The getter has no
        ''' DBNull guard: on a detached row from NewTransactionRow the cell is still DBNull and
        ''' CType throws a plain InvalidCastException. The same holds for every required column
        ''' below.
        ''' </summary>
        Public Property fldTransactionID() As Long
            Get
                Return CType(Me(Me.m_dtTransaction.fldTransactionIDColumn), Long)
            End Get
            Set(ByVal value As Long)
                Me(Me.m_dtTransaction.fldTransactionIDColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Required string column. CType of DBNull to String throws, so on a new row read this only
        ''' after it has been set.
        ''' </summary>
        Public Property fldProductCode() As String
            Get
                Return CType(Me(Me.m_dtTransaction.fldProductCodeColumn), String)
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtTransaction.fldProductCodeColumn) = value
            End Set
        End Property

        Public Property fldGradeCode() As String
            Get
                Return CType(Me(Me.m_dtTransaction.fldGradeCodeColumn), String)
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtTransaction.fldGradeCodeColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Boolean required column. Assigning a value goes through the row's change tracking and
        ''' raises the Changing and Changed events on an attached row.
        ''' </summary>
        Public Property fldTransactionFresh() As Boolean
            Get
                Return CType(Me(Me.m_dtTransaction.fldTransactionFreshColumn), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me(Me.m_dtTransaction.fldTransactionFreshColumn) = value
            End Set
        End Property

        Public Property fldPackageCode() As String
            Get
                Return CType(Me(Me.m_dtTransaction.fldPackageCodeColumn), String)
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtTransaction.fldPackageCodeColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Stored with the Date type as given. No time-zone or kind conversion is done here.
        ''' </summary>
        Public Property fldTransactionDateTime() As Date
            Get
                Return CType(Me(Me.m_dtTransaction.fldTransactionDateTimeColumn), Date)
            End Get
            Set(ByVal value As Date)
                Me(Me.m_dtTransaction.fldTransactionDateTimeColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Integer required column. Nothing in this class keeps it consistent with
        ''' fldTransactionExpiryDate, and both are set independently.
        ''' </summary>
        Public Property fldTransactionExpiryOffset() As Integer
            Get
                Return CType(Me(Me.m_dtTransaction.fldTransactionExpiryOffsetColumn), Integer)
            End Get
            Set(ByVal value As Integer)
                Me(Me.m_dtTransaction.fldTransactionExpiryOffsetColumn) = value
            End Set
        End Property

        Public Property fldTransactionExpiryDate() As Date
            Get
                Return CType(Me(Me.m_dtTransaction.fldTransactionExpiryDateColumn), Date)
            End Get
            Set(ByVal value As Date)
                Me(Me.m_dtTransaction.fldTransactionExpiryDateColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' First nullable column. A DBNull cell makes CType throw InvalidCastException. It is
        ''' rethrown as StrongTypingException with the cast error as inner exception, and the
        ''' message names the table 'dtDataTable'. Check IsfldTransactionPiecesNull before reading.
        ''' </summary>
        Public Property fldTransactionPieces() As Integer
            Get
                Try
                    Return CType(Me(Me.m_dtTransaction.fldTransactionPiecesColumn), Integer)
                Catch e As SysInvalidCastException
                    Throw New SysStrongTypingException("The value for column 'fldTransactionPieces' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Integer)
                Me(Me.m_dtTransaction.fldTransactionPiecesColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Tests the cell for DBNull through the cached column, without reading or converting the
        ''' value.
        ''' </summary>
        Public Function IsfldTransactionPiecesNull() As Boolean
            Return Me.IsNull(Me.m_dtTransaction.fldTransactionPiecesColumn)
        End Function

        ''' <summary>
        ''' Stores DBNull, which this column allows. The row's change events fire as for any other
        ''' assignment.
        ''' </summary>
        Public Sub SetfldTransactionPiecesNull()
            Me(Me.m_dtTransaction.fldTransactionPiecesColumn) = SysConvert.DBNull
        End Sub

        ''' <summary>
        ''' Required Decimal column. Unlike the nullable weight columns, it has no Null helpers.
        ''' </summary>
        Public Property fldTransactionNetWeight() As Decimal
            Get
                Return CType(Me(Me.m_dtTransaction.fldTransactionNetWeightColumn), Decimal)
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtTransaction.fldTransactionNetWeightColumn) = value
            End Set
        End Property

        Public Property fldTransactionExport() As Boolean
            Get
                Return CType(Me(Me.m_dtTransaction.fldTransactionExportColumn), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me(Me.m_dtTransaction.fldTransactionExportColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Short column, so a value outside the Int16 range cannot be stored through this property.
        ''' </summary>
        Public Property fldOperatorCode() As Short
            Get
                Return CType(Me(Me.m_dtTransaction.fldOperatorCodeColumn), Short)
            End Get
            Set(ByVal value As Short)
                Me(Me.m_dtTransaction.fldOperatorCodeColumn) = value
            End Set
        End Property

        Public Property fldTransactionCarton() As Boolean
            Get
                Return CType(Me(Me.m_dtTransaction.fldTransactionCartonColumn), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me(Me.m_dtTransaction.fldTransactionCartonColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Nullable Long column. It follows the pattern of fldTransactionPieces: a guarded getter
        ''' plus IsfldProductEANNull and SetfldProductEANNull.
        ''' </summary>
        Public Property fldProductEAN() As Long
            Get
                Try
                    Return CType(Me(Me.m_dtTransaction.fldProductEANColumn), Long)
                Catch e As SysInvalidCastException
                    Throw New SysStrongTypingException("The value for column 'fldProductEAN' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Long)
                Me(Me.m_dtTransaction.fldProductEANColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Returns True for a row added through NewTransactionRow when this field was never set.
        ''' </summary>
        Public Function IsfldProductEANNull() As Boolean
            Return Me.IsNull(Me.m_dtTransaction.fldProductEANColumn)
        End Function

        Public Sub SetfldProductEANNull()
            Me(Me.m_dtTransaction.fldProductEANColumn) = SysConvert.DBNull
        End Sub

        ''' <summary>
        ''' Nullable Long column. A DBNull value makes the getter throw StrongTypingException, so
        ''' test IsfldTransactionStateIDNull first.
        ''' </summary>
        Public Property fldTransactionStateID() As Long
            Get
                Try
                    Return CType(Me(Me.m_dtTransaction.fldTransactionStateIDColumn), Long)
                Catch e As SysInvalidCastException
                    Throw New SysStrongTypingException("The value for column 'fldTransactionStateID' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Long)
                Me(Me.m_dtTransaction.fldTransactionStateIDColumn) = value
            End Set
        End Property

        Public Function IsfldTransactionStateIDNull() As Boolean
            Return Me.IsNull(Me.m_dtTransaction.fldTransactionStateIDColumn)
        End Function

        Public Sub SetfldTransactionStateIDNull()
            Me(Me.m_dtTransaction.fldTransactionStateIDColumn) = SysConvert.DBNull
        End Sub

        ''' <summary>
        ''' Nullable Boolean. DBNull is a third state, separate from False, and reading it through
        ''' this getter throws rather than returning False.
        ''' </summary>
        Public Property fldTransactionSold() As Boolean
            Get
                Try
                    Return CType(Me(Me.m_dtTransaction.fldTransactionSoldColumn), Boolean)
                Catch e As SysInvalidCastException
                    Throw New SysStrongTypingException("The value for column 'fldTransactionSold' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(Me.m_dtTransaction.fldTransactionSoldColumn) = value
            End Set
        End Property

        Public Function IsfldTransactionSoldNull() As Boolean
            Return Me.IsNull(Me.m_dtTransaction.fldTransactionSoldColumn)
        End Function

        Public Sub SetfldTransactionSoldNull()
            Me(Me.m_dtTransaction.fldTransactionSoldColumn) = SysConvert.DBNull
        End Sub

        ''' <summary>
        ''' Nullable string. An empty string is stored as a value and is not the same as DBNull, so
        ''' IsfldTransactionPCNull returns False for it.
        ''' </summary>
        Public Property fldTransactionPC() As String
            Get
                Try
                    Return CType(Me(Me.m_dtTransaction.fldTransactionPCColumn), String)
                Catch e As SysInvalidCastException
                    Throw New SysStrongTypingException("The value for column 'fldTransactionPC' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtTransaction.fldTransactionPCColumn) = value
            End Set
        End Property

        Public Function IsfldTransactionPCNull() As Boolean
            Return Me.IsNull(Me.m_dtTransaction.fldTransactionPCColumn)
        End Function

        Public Sub SetfldTransactionPCNull()
            Me(Me.m_dtTransaction.fldTransactionPCColumn) = SysConvert.DBNull
        End Sub

        ''' <summary>
        ''' Nullable Long column. It uses the same guarded getter and Null helper pair as the other
        ''' nullable columns.
        ''' </summary>
        Public Property fldBatchID() As Long
            Get
                Try
                    Return CType(Me(Me.m_dtTransaction.fldBatchIDColumn), Long)
                Catch e As SysInvalidCastException
                    Throw New SysStrongTypingException("The value for column 'fldBatchID' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Long)
                Me(Me.m_dtTransaction.fldBatchIDColumn) = value
            End Set
        End Property

        Public Function IsfldBatchIDNull() As Boolean
            Return Me.IsNull(Me.m_dtTransaction.fldBatchIDColumn)
        End Function

        Public Sub SetfldBatchIDNull()
            Me(Me.m_dtTransaction.fldBatchIDColumn) = SysConvert.DBNull
        End Sub

        ''' <summary>
        ''' Nullable Boolean handled like fldTransactionSold, with DBNull as a separate state from
        ''' False.
        ''' </summary>
        Public Property fldTrasnactionMark() As Boolean
            Get
                Try
                    Return CType(Me(Me.m_dtTransaction.fldTrasnactionMarkColumn), Boolean)
                Catch e As SysInvalidCastException
                    Throw New SysStrongTypingException("The value for column 'fldTrasnactionMark' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(Me.m_dtTransaction.fldTrasnactionMarkColumn) = value
            End Set
        End Property

        Public Function IsfldTrasnactionMarkNull() As Boolean
            Return Me.IsNull(Me.m_dtTransaction.fldTrasnactionMarkColumn)
        End Function

        Public Sub SetfldTrasnactionMarkNull()
            Me(Me.m_dtTransaction.fldTrasnactionMarkColumn) = SysConvert.DBNull
        End Sub

        ''' <summary>
        ''' Nullable string. The getter throws for DBNull, but an empty string is returned as is.
        ''' </summary>
        Public Property fldTrasnactionNote() As String
            Get
                Try
                    Return CType(Me(Me.m_dtTransaction.fldTrasnactionNoteColumn), String)
                Catch e As SysInvalidCastException
                    Throw New SysStrongTypingException("The value for column 'fldTrasnactionNote' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtTransaction.fldTrasnactionNoteColumn) = value
            End Set
        End Property

        Public Function IsfldTrasnactionNoteNull() As Boolean
            Return Me.IsNull(Me.m_dtTransaction.fldTrasnactionNoteColumn)
        End Function

        Public Sub SetfldTrasnactionNoteNull()
            Me(Me.m_dtTransaction.fldTrasnactionNoteColumn) = SysConvert.DBNull
        End Sub

        ''' <summary>
        ''' Last property in this class with a Null helper pair. It follows the same guarded-getter
        ''' pattern as fldTransactionPieces.
        ''' </summary>
        Public Property fldTransactionSupplier() As String
            Get
                Try
                    Return CType(Me(Me.m_dtTransaction.fldTransactionSupplierColumn), String)
                Catch e As SysInvalidCastException
                    Throw New SysStrongTypingException("The value for column 'fldTransactionSupplier' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtTransaction.fldTransactionSupplierColumn) = value
            End Set
        End Property

        Public Function IsfldTransactionSupplierNull() As Boolean
            Return Me.IsNull(Me.m_dtTransaction.fldTransactionSupplierColumn)
        End Function

        Public Sub SetfldTransactionSupplierNull()
            Me(Me.m_dtTransaction.fldTransactionSupplierColumn) = SysConvert.DBNull
        End Sub
    End Class
#End Region

End Class
