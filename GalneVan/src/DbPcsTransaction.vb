' Maps one transaction row between SQL Server data access objects and the private fields of this
' partial class. The constructor copies columns from a SqlDataReader into the fields. It uses an
' Ordinals object to find each column and skips any column whose ordinal is -1. SetParamsInsert
' later writes the same fields, except the transaction ID and row version, into an insert
' command's parameters by position. Database NULLs are held as empty Nullable values or Nothing
' strings in the fields, and become DBNull again on the way out. RaisePropertyChanged notifies
' PropertyChanged subscribers by property name.
#Region "DbPcsTransaction - Table Adapter"
Partial Public Class DbPcsTransaction
    Implements System.ComponentModel.INotifyPropertyChanged

#Region "Declarations"

    ''' <summary>
    ''' RaiseEvent does nothing when no handler is attached, so raising this event is harmless when
    ''' the object is not bound to anything.
    ''' </summary>
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged 'Event used for databinding

    ''' <summary>
    ''' The constructor fills this field, but SetParamsInsert never sends it, so an insert built
    ''' from this object carries no transaction ID value.
    ''' </summary>
    Private m_lngfldTransactionID As Long
    Private m_strfldProductCode As String
    Private m_strfldGradeCode As String
    Private m_blnfldTransactionFresh As Boolean
    Private m_strfldPackageCode As String
    ''' <summary>
    ''' Keeps the Date default (1 January of year 1) when the constructor skips this column, and
    ''' SetParamsInsert would then send that default.
    ''' </summary>
    Private m_dfldTransactionDateTime As Date
    Private m_intfldTransactionExpiryOffset As Integer
    Private m_dfldTransactionExpiryDate As Date
    ''' <summary>
    ''' Nullable fields like this one keep a database NULL as "no value" rather than zero.
    ''' SetParamsInsert turns that back into DBNull.
    ''' </summary>
    Private m_intfldTransactionPieces As System.Nullable(Of Integer)
    Private m_decfldTransactionNetWeight As Decimal
    Private m_blnfldTransactionExport As Boolean
    ''' <summary>
    ''' Filled from the reader through an Int16 conversion, so a value outside the Short range would
    ''' fail when the row is read.
    ''' </summary>
    Private m_shtfldOperatorCode As Short
    Private m_blnfldTransactionCarton As Boolean
    Private m_lngfldProductEAN As System.Nullable(Of Long)
    Private m_lngfldTransactionStateID As System.Nullable(Of Long)
    Private m_blnfldTransactionSold As System.Nullable(Of Boolean)
    Private m_strfldTransactionPC As String
    Private m_lngfldBatchID As System.Nullable(Of Long)
    Private m_blnfldTrasnactionMark As System.Nullable(Of Boolean)
    Private m_strfldTrasnactionNote As String
    Private m_strfldTransactionSupplier As String
    Private m_decfldTransactionTareWeight As System.Nullable(Of Decimal)
    Private m_strfldTransactionCustomer As String
    Private m_decfldTransactionPrice As System.Nullable(Of Decimal)
    Private m_strfldExternalSerial As String
    Private m_blnfldIsProcessed As System.Nullable(Of Boolean)
    Private m_decfldTransactionActualWeight As System.Nullable(Of Decimal)
    Private m_blnfldTransactionSubOp As System.Nullable(Of Boolean)
    Private m_strNonTraceableNote As String
    Private m_decStockQty As System.Nullable(Of Decimal)
    Private m_decStockConsumed As System.Nullable(Of Decimal)
    Private m_intfldTransactionOrderID As System.Nullable(Of Integer)
    Private m_lngfldKillNumber As System.Nullable(Of Long)
    Private m_decfldTemperature As System.Nullable(Of Decimal)
    Private m_lngProcessorID As System.Nullable(Of Long)
    Private m_strExternalBatchId As String
    ''' <summary>
    ''' Holds whatever GetRowVersion returns for the row version column's bytes. It is read here but
    ''' not included among the insert parameters.
    ''' </summary>
    Private m_lngTransactionRowVersion As ULong

#End Region 'Declarations

#Region "Constructors"

    ''' <summary>
    ''' Reads the row the reader is currently positioned on, so Read must already have returned
    ''' True. The Ordinals must come from the same result set, because every lookup is by column
    ''' position. Each column is handled in its own block, so a skipped column does not affect the
    ''' others.
    ''' </summary>
    Public Sub New(ByVal drReader As System.Data.SqlClient.SqlDataReader, ByVal oOrdinals As Ordinals)
        ' A negative ordinal means the result set has no such column. The field then keeps its
        ' type default instead of reading anything.
        If oOrdinals.FieldfldTransactionID > -1 Then
            m_lngfldTransactionID = CType(drReader.Item(oOrdinals.FieldfldTransactionID), Long)
        End If
        If oOrdinals.FieldfldProductCode > -1 Then
            ' Plain casts like this one have no IsDBNull check. A NULL in such a column raises an
            ' InvalidCastException, and the object is not created.
            m_strfldProductCode = CType(drReader.Item(oOrdinals.FieldfldProductCode), String)
        End If
        If oOrdinals.FieldfldGradeCode > -1 Then
            m_strfldGradeCode = CType(drReader.Item(oOrdinals.FieldfldGradeCode), String)
        End If
        If oOrdinals.FieldfldTransactionFresh > -1 Then
            m_blnfldTransactionFresh = CType(drReader.Item(oOrdinals.FieldfldTransactionFresh), Boolean)
        End If
        If oOrdinals.FieldfldPackageCode > -1 Then
            m_strfldPackageCode = CType(drReader.Item(oOrdinals.FieldfldPackageCode), String)
        End If
        If oOrdinals.FieldfldTransactionDateTime > -1 Then
            m_dfldTransactionDateTime = CType(drReader.Item(oOrdinals.FieldfldTransactionDateTime), Date)
        End If
        If oOrdinals.FieldfldTransactionExpiryOffset > -1 Then
            m_intfldTransactionExpiryOffset = CType(drReader.Item(oOrdinals.FieldfldTransactionExpiryOffset), Integer)
        End If
        If oOrdinals.FieldfldTransactionExpiryDate > -1 Then
            m_dfldTransactionExpiryDate = CType(drReader.Item(oOrdinals.FieldfldTransactionExpiryDate), Date)
        End If
        If oOrdinals.FieldfldTransactionPieces > -1 Then
            ' For example, if the pieces column holds NULL, IsDBNull is true and the field gets an
            ' empty Nullable(Of Integer). If it holds 12, the boxed Int32 is cast and wrapped as
            ' 12.
            m_intfldTransactionPieces = If(Not drReader.IsDBNull(oOrdinals.FieldfldTransactionPieces), New System.Nullable(Of Integer)(CType(drReader.Item(oOrdinals.FieldfldTransactionPieces), System.Int32)), New System.Nullable(Of Integer)())
        End If
        If oOrdinals.FieldfldTransactionNetWeight > -1 Then
            m_decfldTransactionNetWeight = CType(drReader.Item(oOrdinals.FieldfldTransactionNetWeight), Decimal)
        End If
        If oOrdinals.FieldfldTransactionExport > -1 Then
            m_blnfldTransactionExport = CType(drReader.Item(oOrdinals.FieldfldTransactionExport), Boolean)
        End If
        If oOrdinals.FieldfldOperatorCode > -1 Then
            ' The reader value is converted to Int16 to match the Short field. Unlike the nullable
            ' columns, a NULL here throws.
            m_shtfldOperatorCode = CType(drReader.Item(oOrdinals.FieldfldOperatorCode), System.Int16)
        End If
        If oOrdinals.FieldfldTransactionCarton > -1 Then
            m_blnfldTransactionCarton = CType(drReader.Item(oOrdinals.FieldfldTransactionCarton), Boolean)
        End If
        If oOrdinals.FieldfldProductEAN > -1 Then
            m_lngfldProductEAN = If(Not drReader.IsDBNull(oOrdinals.FieldfldProductEAN), New System.Nullable(Of Long)(CType(drReader.Item(oOrdinals.FieldfldProductEAN), System.Int64)), New System.Nullable(Of Long)())
        End If
        If oOrdinals.FieldfldTransactionStateID > -1 Then
            m_lngfldTransactionStateID = If(Not drReader.IsDBNull(oOrdinals.FieldfldTransactionStateID), New System.Nullable(Of Long)(CType(drReader.Item(oOrdinals.FieldfldTransactionStateID), System.Int64)), New System.Nullable(Of Long)())
        End If
        If oOrdinals.FieldfldTransactionSold > -1 Then
            m_blnfldTransactionSold = If(Not drReader.IsDBNull(oOrdinals.FieldfldTransactionSold), New System.Nullable(Of Boolean)(CType(drReader.Item(oOrdinals.FieldfldTransactionSold), System.Boolean)), New System.Nullable(Of Boolean)())
        End If
        If oOrdinals.FieldfldTransactionPC > -1 Then
            ' String columns that may be NULL become Nothing rather than an empty string.
            ' SetParamsInsert tests for Nothing to send DBNull back.
            m_strfldTransactionPC = If(drReader.IsDBNull(oOrdinals.FieldfldTransactionPC), Nothing, CType(drReader.Item(oOrdinals.FieldfldTransactionPC), String))
        End If
        If oOrdinals.FieldfldBatchID > -1 Then
            m_lngfldBatchID = If(Not drReader.IsDBNull(oOrdinals.FieldfldBatchID), New System.Nullable(Of Long)(CType(drReader.Item(oOrdinals.FieldfldBatchID), System.Int64)), New System.Nullable(Of Long)())
        End If
        If oOrdinals.FieldfldTrasnactionMark > -1 Then
            m_blnfldTrasnactionMark = If(Not drReader.IsDBNull(oOrdinals.FieldfldTrasnactionMark), New System.Nullable(Of Boolean)(CType(drReader.Item(oOrdinals.FieldfldTrasnactionMark), System.Boolean)), New System.Nullable(Of Boolean)())
        End If
        If oOrdinals.FieldfldTrasnactionNote > -1 Then
            m_strfldTrasnactionNote = If(drReader.IsDBNull(oOrdinals.FieldfldTrasnactionNote), Nothing, CType(drReader.Item(oOrdinals.FieldfldTrasnactionNote), String))
        End If
        If oOrdinals.FieldfldTransactionSupplier > -1 Then
            m_strfldTransactionSupplier = If(drReader.IsDBNull(oOrdinals.FieldfldTransactionSupplier), Nothing, CType(drReader.Item(oOrdinals.FieldfldTransactionSupplier), String))
        End If
        If oOrdinals.FieldfldTransactionTareWeight > -1 Then
            m_decfldTransactionTareWeight = If(Not drReader.IsDBNull(oOrdinals.FieldfldTransactionTareWeight), New System.Nullable(Of Decimal)(CType(drReader.Item(oOrdinals.FieldfldTransactionTareWeight), System.Decimal)), New System.Nullable(Of Decimal)())
        End If
        If oOrdinals.FieldfldTransactionCustomer > -1 Then
            m_strfldTransactionCustomer = If(drReader.IsDBNull(oOrdinals.FieldfldTransactionCustomer), Nothing, CType(drReader.Item(oOrdinals.FieldfldTransactionCustomer), String))
        End If
        If oOrdinals.FieldfldTransactionPrice > -1 Then
            m_decfldTransactionPrice = If(Not drReader.IsDBNull(oOrdinals.FieldfldTransactionPrice), New System.Nullable(Of Decimal)(CType(drReader.Item(oOrdinals.FieldfldTransactionPrice), System.Decimal)), New System.Nullable(Of Decimal)())
        End If
        If oOrdinals.FieldfldExternalSerial > -1 Then
            m_strfldExternalSerial = If(drReader.IsDBNull(oOrdinals.FieldfldExternalSerial), Nothing, CType(drReader.Item(oOrdinals.FieldfldExternalSerial), String))
        End If
        If oOrdinals.FieldfldIsProcessed > -1 Then
            m_blnfldIsProcessed = If(Not drReader.IsDBNull(oOrdinals.FieldfldIsProcessed), New System.Nullable(Of Boolean)(CType(drReader.Item(oOrdinals.FieldfldIsProcessed), System.Boolean)), New System.Nullable(Of Boolean)())
        End If
        If oOrdinals.FieldfldTransactionActualWeight > -1 Then
            m_decfldTransactionActualWeight = If(Not drReader.IsDBNull(oOrdinals.FieldfldTransactionActualWeight), New System.Nullable(Of Decimal)(CType(drReader.Item(oOrdinals.FieldfldTransactionActualWeight), System.Decimal)), New System.Nullable(Of Decimal)())
        End If
        If oOrdinals.FieldfldTransactionSubOp > -1 Then
            m_blnfldTransactionSubOp = If(Not drReader.IsDBNull(oOrdinals.FieldfldTransactionSubOp), New System.Nullable(Of Boolean)(CType(drReader.Item(oOrdinals.FieldfldTransactionSubOp), System.Boolean)), New System.Nullable(Of Boolean)())
        End If
        If oOrdinals.FieldNonTraceableNote > -1 Then
            m_strNonTraceableNote = If(drReader.IsDBNull(oOrdinals.FieldNonTraceableNote), Nothing, CType(drReader.Item(oOrdinals.FieldNonTraceableNote), String))
        End If
        If oOrdinals.FieldStockQty > -1 Then
            m_decStockQty = If(Not drReader.IsDBNull(oOrdinals.FieldStockQty), New System.Nullable(Of Decimal)(CType(drReader.Item(oOrdinals.FieldStockQty), System.Decimal)), New System.Nullable(Of Decimal)())
        End If
        If oOrdinals.FieldStockConsumed > -1 Then
            m_decStockConsumed = If(Not drReader.IsDBNull(oOrdinals.FieldStockConsumed), New System.Nullable(Of Decimal)(CType(drReader.Item(oOrdinals.FieldStockConsumed), System.Decimal)), New System.Nullable(Of Decimal)())
        End If
        If oOrdinals.FieldfldTransactionOrderID > -1 Then
            m_intfldTransactionOrderID = If(Not drReader.IsDBNull(oOrdinals.FieldfldTransactionOrderID), New System.Nullable(Of Integer)(CType(drReader.Item(oOrdinals.FieldfldTransactionOrderID), System.Int32)), New System.Nullable(Of Integer)())
        End If
        If oOrdinals.FieldfldKillNumber > -1 Then
            m_lngfldKillNumber = If(Not drReader.IsDBNull(oOrdinals.FieldfldKillNumber), New System.Nullable(Of Long)(CType(drReader.Item(oOrdinals.FieldfldKillNumber), System.Int64)), New System.Nullable(Of Long)())
        End If
        If oOrdinals.FieldfldTemperature > -1 Then
            m_decfldTemperature = If(Not drReader.IsDBNull(oOrdinals.FieldfldTemperature), New System.Nullable(Of Decimal)(CType(drReader.Item(oOrdinals.FieldfldTemperature), System.Decimal)), New System.Nullable(Of Decimal)())
        End If
        If oOrdinals.FieldProcessorID > -1 Then
            m_lngProcessorID = If(Not drReader.IsDBNull(oOrdinals.FieldProcessorID), New System.Nullable(Of Long)(CType(drReader.Item(oOrdinals.FieldProcessorID), System.Int64)), New System.Nullable(Of Long)())
        End If
        If oOrdinals.FieldExternalBatchId > -1 Then
            m_strExternalBatchId = If(drReader.IsDBNull(oOrdinals.FieldExternalBatchId), Nothing, CType(drReader.Item(oOrdinals.FieldExternalBatchId), String))
        End If
        If oOrdinals.FieldTransactionRowVersion > -1 Then
            ' The column is cast straight to Byte(), so a NULL row version would throw. The bytes
            ' are handed to GetRowVersion and its ULong result is stored.
            m_lngTransactionRowVersion = GetRowVersion(CType(drReader.Item(oOrdinals.FieldTransactionRowVersion), Byte()))
        End If
    End Sub 'New

#End Region 'Constructors

#Region "Methods"
    ''' <summary>
    ''' Wraps the name in PropertyChangedEventArgs and raises the event with this object as the
    ''' sender. The name is passed through unchecked, so subscribers receive whatever string the
    ''' caller supplies.
    ''' </summary>
    Protected Sub RaisePropertyChanged(ByVal strPropertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(strPropertyName))
    End Sub

    ''' <summary>
    ''' Fills parameters purely by index, so the command must already hold at least 35 parameters (0
    ''' to 34) in exactly this column order. An index past the end of the collection throws. A
    ''' reordered collection would silently store values in the wrong columns.
    ''' </summary>
    Protected Sub SetParamsInsert(ByVal scCommand As System.Data.SqlClient.SqlCommand)
        scCommand.Parameters(0).Value = m_strfldProductCode
        scCommand.Parameters(1).Value = m_strfldGradeCode
        ' Value-type fields go in directly. If the constructor skipped their column, their
        ' defaults (False, 0 or the Date default) are what gets inserted.
        scCommand.Parameters(2).Value = m_blnfldTransactionFresh
        scCommand.Parameters(3).Value = m_strfldPackageCode
        scCommand.Parameters(4).Value = m_dfldTransactionDateTime
        scCommand.Parameters(5).Value = m_intfldTransactionExpiryOffset
        scCommand.Parameters(6).Value = m_dfldTransactionExpiryDate
        ' Casting the value to Object gives both branches of If a common type; Integer and DBNull
        ' have none on their own. For example, pieces of 12 sends 12, and no value sends
        ' DBNull.Value.
        scCommand.Parameters(7).Value = If(m_intfldTransactionPieces.HasValue, DirectCast(m_intfldTransactionPieces.Value, Object), System.DBNull.Value)
        scCommand.Parameters(8).Value = m_decfldTransactionNetWeight
        scCommand.Parameters(9).Value = m_blnfldTransactionExport
        scCommand.Parameters(10).Value = m_shtfldOperatorCode
        scCommand.Parameters(11).Value = m_blnfldTransactionCarton
        scCommand.Parameters(12).Value = If(m_lngfldProductEAN.HasValue, DirectCast(m_lngfldProductEAN.Value, Object), System.DBNull.Value)
        scCommand.Parameters(13).Value = If(m_lngfldTransactionStateID.HasValue, DirectCast(m_lngfldTransactionStateID.Value, Object), System.DBNull.Value)
        scCommand.Parameters(14).Value = If(m_blnfldTransactionSold.HasValue, DirectCast(m_blnfldTransactionSold.Value, Object), System.DBNull.Value)
        ' Strings use Is Nothing instead of HasValue, and both branches are cast to Object so If
        ' has one result type. A Nothing string becomes DBNull, while an empty string is sent as
        ' an empty string.
        scCommand.Parameters(15).Value = If(m_strfldTransactionPC Is Nothing, DirectCast(System.DBNull.Value, Object), DirectCast(m_strfldTransactionPC, Object))
        scCommand.Parameters(16).Value = If(m_lngfldBatchID.HasValue, DirectCast(m_lngfldBatchID.Value, Object), System.DBNull.Value)
        scCommand.Parameters(17).Value = If(m_blnfldTrasnactionMark.HasValue, DirectCast(m_blnfldTrasnactionMark.Value, Object), System.DBNull.Value)
        scCommand.Parameters(18).Value = If(m_strfldTrasnactionNote Is Nothing, DirectCast(System.DBNull.Value, Object), DirectCast(m_strfldTrasnactionNote, Object))
        scCommand.Parameters(19).Value = If(m_strfldTransactionSupplier Is Nothing, DirectCast(System.DBNull.Value, Object), DirectCast(m_strfldTransactionSupplier, Object))
        ' The tare weight is optional and travels independently of the net weight at index 8,
        ' which is always sent as a plain Decimal.
        scCommand.Parameters(20).Value = If(m_decfldTransactionTareWeight.HasValue, DirectCast(m_decfldTransactionTareWeight.Value, Object), System.DBNull.Value)
        scCommand.Parameters(21).Value = If(m_strfldTransactionCustomer Is Nothing, DirectCast(System.DBNull.Value, Object), DirectCast(m_strfldTransactionCustomer, Object))
        scCommand.Parameters(22).Value = If(m_decfldTransactionPrice.HasValue, DirectCast(m_decfldTransactionPrice.Value, Object), System.DBNull.Value)
        scCommand.Parameters(23).Value = If(m_strfldExternalSerial Is Nothing, DirectCast(System.DBNull.Value, Object), DirectCast(m_strfldExternalSerial, Object))
        scCommand.Parameters(24).Value = If(m_blnfldIsProcessed.HasValue, DirectCast(m_blnfldIsProcessed.Value, Object), System.DBNull.Value)
        scCommand.Parameters(25).Value = If(m_decfldTransactionActualWeight.HasValue, DirectCast(m_decfldTransactionActualWeight.Value, Object), System.DBNull.Value)
        scCommand.Parameters(26).Value = If(m_blnfldTransactionSubOp.HasValue, DirectCast(m_blnfldTransactionSubOp.Value, Object), System.DBNull.Value)
        scCommand.Parameters(27).Value = If(m_strNonTraceableNote Is Nothing, DirectCast(System.DBNull.Value, Object), DirectCast(m_strNonTraceableNote, Object))
        scCommand.Parameters(28).Value = If(m_decStockQty.HasValue, DirectCast(m_decStockQty.Value, Object), System.DBNull.Value)
        scCommand.Parameters(29).Value = If(m_decStockConsumed.HasValue, DirectCast(m_decStockConsumed.Value, Object), System.DBNull.Value)
        scCommand.Parameters(30).Value = If(m_intfldTransactionOrderID.HasValue, DirectCast(m_intfldTransactionOrderID.Value, Object), System.DBNull.Value)
        ' For example, when the Ordinals gave -1 for the kill number column, this field never got
        ' a value, so parameter 31 receives DBNull.
        scCommand.Parameters(31).Value = If(m_lngfldKillNumber.HasValue, DirectCast(m_lngfldKillNumber.Value, Object), System.DBNull.Value)
        scCommand.Parameters(32).Value = If(m_decfldTemperature.HasValue, DirectCast(m_decfldTemperature.Value, Object), System.DBNull.Value)
        scCommand.Parameters(33).Value = If(m_lngProcessorID.HasValue, DirectCast(m_lngProcessorID.Value, Object), System.DBNull.Value)
        ' Index 34 is the last one written. Any parameters beyond it in the command keep whatever
        ' values they already had.
        scCommand.Parameters(34).Value = If(m_strExternalBatchId Is Nothing, DirectCast(System.DBNull.Value, Object), DirectCast(m_strExternalBatchId, Object))
    End Sub


#End Region 'Methods

End Class 'DbPcsTransaction
#End Region
