Partial Public NotInheritable Class clsDbTRANSACTION
    
    Partial Public Class clsDtTRANSACTION
        Inherits Global.System.Data.TypedTableBase(Of clsDrTRANSACTION)
        
        Public Overloads Sub AddTRANSACTIONRow(ByVal row As clsDrTRANSACTION)
            Me.Rows.Add(row)
        End Sub
        
        Public Overloads Function AddTRANSACTIONRow( _
                    ByVal fldTransactionID As Long,  _
                    ByVal fldProductCode As String,  _
                    ByVal fldGradeCode As String,  _
                    ByVal fldTransactionFresh As Boolean,  _
                    ByVal fldPackageCode As String,  _
                    ByVal fldTransactionDateTime As Date,  _
                    ByVal fldTransactionExpiryOffset As Integer,  _
                    ByVal fldTransactionExpiryDate As Date,  _
                    ByVal fldTransactionPieces As Integer,  _
                    ByVal fldTransactionNetWeight As Decimal,  _
                    ByVal fldTransactionExport As Boolean,  _
                    ByVal fldOperatorCode As Short,  _
                    ByVal fldTransactionCarton As Boolean,  _
                    ByVal fldProductEAN As Long,  _
                    ByVal fldTransactionStateID As Long,  _
                    ByVal fldTransactionSold As Boolean,  _
                    ByVal fldTransactionPC As String,  _
                    ByVal fldBatchID As Long,  _
                    ByVal fldTrasnactionMark As Boolean,  _
                    ByVal fldTrasnactionNote As String,  _
                    ByVal fldTransactionSupplier As String,  _
                    ByVal fldTransactionTareWeight As Decimal,  _
                    ByVal fldTransactionPrice As Decimal,  _
                    ByVal fldTransactionCustomer As String,  _
                    ByVal fldExternalSerial As String) As clsDrTRANSACTION
            Dim rowclsDrTRANSACTION As clsDrTRANSACTION = CType(Me.NewRow,clsDrTRANSACTION)
            Dim columnValuesArray() As Object = New Object() {fldTransactionID, fldProductCode, fldGradeCode, fldTransactionFresh, fldPackageCode, fldTransactionDateTime, fldTransactionExpiryOffset, fldTransactionExpiryDate, fldTransactionPieces, fldTransactionNetWeight, fldTransactionExport, fldOperatorCode, fldTransactionCarton, fldProductEAN, fldTransactionStateID, fldTransactionSold, fldTransactionPC, fldBatchID, fldTrasnactionMark, fldTrasnactionNote, fldTransactionSupplier, fldTransactionTareWeight, fldTransactionPrice, fldTransactionCustomer, fldExternalSerial}
            rowclsDrTRANSACTION.ItemArray = columnValuesArray
            Me.Rows.Add(rowclsDrTRANSACTION)
            Return rowclsDrTRANSACTION
        End Function
        
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As clsDtTRANSACTION = CType(MyBase.Clone,clsDtTRANSACTION)
            cln.InitVars
            Return cln
        End Function
        
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New clsDtTRANSACTION
        End Function
        
        Friend Sub InitVars()
            Me.m_dcfldTransactionID = MyBase.Columns(clsDtTRANSACTION.FieldNamefldTransactionID)
            Me.m_dcfldProductCode = MyBase.Columns(clsDtTRANSACTION.FieldNamefldProductCode)
            Me.m_dcfldGradeCode = MyBase.Columns(clsDtTRANSACTION.FieldNamefldGradeCode)
            Me.m_dcfldTransactionFresh = MyBase.Columns(clsDtTRANSACTION.FieldNamefldTransactionFresh)
            Me.m_dcfldPackageCode = MyBase.Columns(clsDtTRANSACTION.FieldNamefldPackageCode)
            Me.m_dcfldTransactionDateTime = MyBase.Columns(clsDtTRANSACTION.FieldNamefldTransactionDateTime)
            Me.m_dcfldTransactionExpiryOffset = MyBase.Columns(clsDtTRANSACTION.FieldNamefldTransactionExpiryOffset)
            Me.m_dcfldTransactionExpiryDate = MyBase.Columns(clsDtTRANSACTION.FieldNamefldTransactionExpiryDate)
            Me.m_dcfldTransactionPieces = MyBase.Columns(clsDtTRANSACTION.FieldNamefldTransactionPieces)
            Me.m_dcfldTransactionNetWeight = MyBase.Columns(clsDtTRANSACTION.FieldNamefldTransactionNetWeight)
            Me.m_dcfldTransactionExport = MyBase.Columns(clsDtTRANSACTION.FieldNamefldTransactionExport)
            Me.m_dcfldOperatorCode = MyBase.Columns(clsDtTRANSACTION.FieldNamefldOperatorCode)
            Me.m_dcfldTransactionCarton = MyBase.Columns(clsDtTRANSACTION.FieldNamefldTransactionCarton)
            Me.m_dcfldProductEAN = MyBase.Columns(clsDtTRANSACTION.FieldNamefldProductEAN)
            Me.m_dcfldTransactionStateID = MyBase.Columns(clsDtTRANSACTION.FieldNamefldTransactionStateID)
            Me.m_dcfldTransactionSold = MyBase.Columns(clsDtTRANSACTION.FieldNamefldTransactionSold)
            Me.m_dcfldTransactionPC = MyBase.Columns(clsDtTRANSACTION.FieldNamefldTransactionPC)
            Me.m_dcfldBatchID = MyBase.Columns(clsDtTRANSACTION.FieldNamefldBatchID)
            Me.m_dcfldTrasnactionMark = MyBase.Columns(clsDtTRANSACTION.FieldNamefldTrasnactionMark)
            Me.m_dcfldTrasnactionNote = MyBase.Columns(clsDtTRANSACTION.FieldNamefldTrasnactionNote)
            Me.m_dcfldTransactionSupplier = MyBase.Columns(clsDtTRANSACTION.FieldNamefldTransactionSupplier)
            Me.m_dcfldTransactionTareWeight = MyBase.Columns(clsDtTRANSACTION.FieldNamefldTransactionTareWeight)
            Me.m_dcfldTransactionPrice = MyBase.Columns(clsDtTRANSACTION.FieldNamefldTransactionPrice)
            Me.m_dcfldTransactionCustomer = MyBase.Columns(clsDtTRANSACTION.FieldNamefldTransactionCustomer)
            Me.m_dcfldExternalSerial = MyBase.Columns(clsDtTRANSACTION.FieldNamefldExternalSerial)
        End Sub
        
        Private Sub InitClass()
            Me.m_dcfldTransactionID = New Global.System.Data.DataColumn(clsDtTRANSACTION.FieldNamefldTransactionID, GetType(Long), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldTransactionID.AllowDBNull = false
            MyBase.Columns.Add(Me.m_dcfldTransactionID)
            Me.m_dcfldProductCode = New Global.System.Data.DataColumn(clsDtTRANSACTION.FieldNamefldProductCode, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldProductCode.AllowDBNull = false
            MyBase.Columns.Add(Me.m_dcfldProductCode)
            Me.m_dcfldGradeCode = New Global.System.Data.DataColumn(clsDtTRANSACTION.FieldNamefldGradeCode, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldGradeCode.AllowDBNull = false
            MyBase.Columns.Add(Me.m_dcfldGradeCode)
            Me.m_dcfldTransactionFresh = New Global.System.Data.DataColumn(clsDtTRANSACTION.FieldNamefldTransactionFresh, GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldTransactionFresh.AllowDBNull = false
            MyBase.Columns.Add(Me.m_dcfldTransactionFresh)
            Me.m_dcfldPackageCode = New Global.System.Data.DataColumn(clsDtTRANSACTION.FieldNamefldPackageCode, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldPackageCode.AllowDBNull = false
            MyBase.Columns.Add(Me.m_dcfldPackageCode)
            Me.m_dcfldTransactionDateTime = New Global.System.Data.DataColumn(clsDtTRANSACTION.FieldNamefldTransactionDateTime, GetType(Date), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldTransactionDateTime.AllowDBNull = false
            MyBase.Columns.Add(Me.m_dcfldTransactionDateTime)
            Me.m_dcfldTransactionExpiryOffset = New Global.System.Data.DataColumn(clsDtTRANSACTION.FieldNamefldTransactionExpiryOffset, GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldTransactionExpiryOffset.AllowDBNull = false
            MyBase.Columns.Add(Me.m_dcfldTransactionExpiryOffset)
            Me.m_dcfldTransactionExpiryDate = New Global.System.Data.DataColumn(clsDtTRANSACTION.FieldNamefldTransactionExpiryDate, GetType(Date), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldTransactionExpiryDate.AllowDBNull = false
            MyBase.Columns.Add(Me.m_dcfldTransactionExpiryDate)
            Me.m_dcfldTransactionPieces = New Global.System.Data.DataColumn(clsDtTRANSACTION.FieldNamefldTransactionPieces, GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldTransactionPieces.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcfldTransactionPieces)
            Me.m_dcfldTransactionNetWeight = New Global.System.Data.DataColumn(clsDtTRANSACTION.FieldNamefldTransactionNetWeight, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldTransactionNetWeight.AllowDBNull = false
            MyBase.Columns.Add(Me.m_dcfldTransactionNetWeight)
            Me.m_dcfldTransactionExport = New Global.System.Data.DataColumn(clsDtTRANSACTION.FieldNamefldTransactionExport, GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldTransactionExport.AllowDBNull = false
            MyBase.Columns.Add(Me.m_dcfldTransactionExport)
            Me.m_dcfldOperatorCode = New Global.System.Data.DataColumn(clsDtTRANSACTION.FieldNamefldOperatorCode, GetType(Short), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldOperatorCode.AllowDBNull = false
            MyBase.Columns.Add(Me.m_dcfldOperatorCode)
            Me.m_dcfldTransactionCarton = New Global.System.Data.DataColumn(clsDtTRANSACTION.FieldNamefldTransactionCarton, GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldTransactionCarton.AllowDBNull = false
            MyBase.Columns.Add(Me.m_dcfldTransactionCarton)
            Me.m_dcfldProductEAN = New Global.System.Data.DataColumn(clsDtTRANSACTION.FieldNamefldProductEAN, GetType(Long), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldProductEAN.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcfldProductEAN)
            Me.m_dcfldTransactionStateID = New Global.System.Data.DataColumn(clsDtTRANSACTION.FieldNamefldTransactionStateID, GetType(Long), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldTransactionStateID.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcfldTransactionStateID)
            Me.m_dcfldTransactionSold = New Global.System.Data.DataColumn(clsDtTRANSACTION.FieldNamefldTransactionSold, GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldTransactionSold.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcfldTransactionSold)
            Me.m_dcfldTransactionPC = New Global.System.Data.DataColumn(clsDtTRANSACTION.FieldNamefldTransactionPC, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldTransactionPC.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcfldTransactionPC)
            Me.m_dcfldBatchID = New Global.System.Data.DataColumn(clsDtTRANSACTION.FieldNamefldBatchID, GetType(Long), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldBatchID.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcfldBatchID)
            Me.m_dcfldTrasnactionMark = New Global.System.Data.DataColumn(clsDtTRANSACTION.FieldNamefldTrasnactionMark, GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldTrasnactionMark.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcfldTrasnactionMark)
            Me.m_dcfldTrasnactionNote = New Global.System.Data.DataColumn(clsDtTRANSACTION.FieldNamefldTrasnactionNote, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldTrasnactionNote.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcfldTrasnactionNote)
            Me.m_dcfldTransactionSupplier = New Global.System.Data.DataColumn(clsDtTRANSACTION.FieldNamefldTransactionSupplier, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldTransactionSupplier.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcfldTransactionSupplier)
            Me.m_dcfldTransactionTareWeight = New Global.System.Data.DataColumn(clsDtTRANSACTION.FieldNamefldTransactionTareWeight, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldTransactionTareWeight.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcfldTransactionTareWeight)
            Me.m_dcfldTransactionPrice = New Global.System.Data.DataColumn(clsDtTRANSACTION.FieldNamefldTransactionPrice, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldTransactionPrice.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcfldTransactionPrice)
            Me.m_dcfldTransactionCustomer = New Global.System.Data.DataColumn(clsDtTRANSACTION.FieldNamefldTransactionCustomer, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldTransactionCustomer.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcfldTransactionCustomer)
            Me.m_dcfldExternalSerial = New Global.System.Data.DataColumn(clsDtTRANSACTION.FieldNamefldExternalSerial, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldExternalSerial.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcfldExternalSerial)
        End Sub
        
        Public Function NewTRANSACTIONRow() As clsDrTRANSACTION
            Return CType(Me.NewRow,clsDrTRANSACTION)
        End Function
        
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New clsDrTRANSACTION(builder)
        End Function
        
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(clsDrTRANSACTION)
        End Function
        
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.TRANSACTIONRowChangedEvent) Is Nothing) Then
                RaiseEvent TRANSACTIONRowChanged(Me, New clsDtTRANSACTIONRowChangeEventArgs(CType(e.Row,clsDrTRANSACTION), e.Action))
            End If
        End Sub
        
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.TRANSACTIONRowChangingEvent) Is Nothing) Then
                RaiseEvent TRANSACTIONRowChanging(Me, New clsDtTRANSACTIONRowChangeEventArgs(CType(e.Row,clsDrTRANSACTION), e.Action))
            End If
        End Sub
        
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.TRANSACTIONRowDeletedEvent) Is Nothing) Then
                RaiseEvent TRANSACTIONRowDeleted(Me, New clsDtTRANSACTIONRowChangeEventArgs(CType(e.Row,clsDrTRANSACTION), e.Action))
            End If
        End Sub
        
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.TRANSACTIONRowDeletingEvent) Is Nothing) Then
                RaiseEvent TRANSACTIONRowDeleting(Me, New clsDtTRANSACTIONRowChangeEventArgs(CType(e.Row,clsDrTRANSACTION), e.Action))
            End If
        End Sub
        
        Public Sub RemoveTRANSACTIONRow(ByVal row As clsDrTRANSACTION)
            Me.Rows.Remove(row)
        End Sub
        
        Public Delegate Sub TRANSACTIONRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtTRANSACTIONRowChangeEventArgs)
        
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class clsDrTRANSACTION
        Inherits Global.System.Data.DataRow
        
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.m_dtTRANSACTION = CType(Me.Table,clsDtTRANSACTION)
        End Sub
        
        Public Property fldTransactionID As Long
            Get
                Return CType(Me(Me.m_dtTRANSACTION.fldTransactionIDColumn),Long)
            End Get
            Set
                Me(Me.m_dtTRANSACTION.fldTransactionIDColumn) = value
            End Set
        End Property
        
        Public Property fldProductCode As String
            Get
                Return CType(Me(Me.m_dtTRANSACTION.fldProductCodeColumn),String)
            End Get
            Set
                Me(Me.m_dtTRANSACTION.fldProductCodeColumn) = value
            End Set
        End Property
        
        Public Property fldGradeCode As String
            Get
                Return CType(Me(Me.m_dtTRANSACTION.fldGradeCodeColumn),String)
            End Get
            Set
                Me(Me.m_dtTRANSACTION.fldGradeCodeColumn) = value
            End Set
        End Property
        
        Public Property fldTransactionFresh As Boolean
            Get
                Return CType(Me(Me.m_dtTRANSACTION.fldTransactionFreshColumn),Boolean)
            End Get
            Set
                Me(Me.m_dtTRANSACTION.fldTransactionFreshColumn) = value
            End Set
        End Property
        
        Public Property fldPackageCode As String
            Get
                Return CType(Me(Me.m_dtTRANSACTION.fldPackageCodeColumn),String)
            End Get
            Set
                Me(Me.m_dtTRANSACTION.fldPackageCodeColumn) = value
            End Set
        End Property
        
        Public Property fldTransactionDateTime As Date
            Get
                Return CType(Me(Me.m_dtTRANSACTION.fldTransactionDateTimeColumn),Date)
            End Get
            Set
                Me(Me.m_dtTRANSACTION.fldTransactionDateTimeColumn) = value
            End Set
        End Property
        
        Public Property fldTransactionExpiryOffset As Integer
            Get
                Return CType(Me(Me.m_dtTRANSACTION.fldTransactionExpiryOffsetColumn),Integer)
            End Get
            Set
                Me(Me.m_dtTRANSACTION.fldTransactionExpiryOffsetColumn) = value
            End Set
        End Property
        
        Public Property fldTransactionExpiryDate As Date
            Get
                Return CType(Me(Me.m_dtTRANSACTION.fldTransactionExpiryDateColumn),Date)
            End Get
            Set
                Me(Me.m_dtTRANSACTION.fldTransactionExpiryDateColumn) = value
            End Set
        End Property
        
        Public Property fldTransactionPieces As Integer
            Get
                Try 
                    Return CType(Me(Me.m_dtTRANSACTION.fldTransactionPiecesColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'fldTransactionPieces' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtTRANSACTION.fldTransactionPiecesColumn) = value
            End Set
        End Property
        
        Public Function IsfldTransactionPiecesNull() As Boolean
            Return Me.IsNull(Me.m_dtTRANSACTION.fldTransactionPiecesColumn)
        End Function
        
        Public Sub SetfldTransactionPiecesNull()
            Me(Me.m_dtTRANSACTION.fldTransactionPiecesColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Property fldTransactionNetWeight As Decimal
            Get
                Return CType(Me(Me.m_dtTRANSACTION.fldTransactionNetWeightColumn),Decimal)
            End Get
            Set
                Me(Me.m_dtTRANSACTION.fldTransactionNetWeightColumn) = value
            End Set
        End Property
        
        Public Property fldTransactionExport As Boolean
            Get
                Return CType(Me(Me.m_dtTRANSACTION.fldTransactionExportColumn),Boolean)
            End Get
            Set
                Me(Me.m_dtTRANSACTION.fldTransactionExportColumn) = value
            End Set
        End Property
        
        Public Property fldOperatorCode As Short
            Get
                Return CType(Me(Me.m_dtTRANSACTION.fldOperatorCodeColumn),Short)
            End Get
            Set
                Me(Me.m_dtTRANSACTION.fldOperatorCodeColumn) = value
            End Set
        End Property
        
        Public Property fldTransactionCarton As Boolean
            Get
                Return CType(Me(Me.m_dtTRANSACTION.fldTransactionCartonColumn),Boolean)
            End Get
            Set
                Me(Me.m_dtTRANSACTION.fldTransactionCartonColumn) = value
            End Set
        End Property
        
        Public Property fldProductEAN As Long
            Get
                Try 
                    Return CType(Me(Me.m_dtTRANSACTION.fldProductEANColumn),Long)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'fldProductEAN' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtTRANSACTION.fldProductEANColumn) = value
            End Set
        End Property
        
        Public Function IsfldProductEANNull() As Boolean
            Return Me.IsNull(Me.m_dtTRANSACTION.fldProductEANColumn)
        End Function
        
        Public Sub SetfldProductEANNull()
            Me(Me.m_dtTRANSACTION.fldProductEANColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Property fldTransactionStateID As Long
            Get
                Try 
                    Return CType(Me(Me.m_dtTRANSACTION.fldTransactionStateIDColumn),Long)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'fldTransactionStateID' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtTRANSACTION.fldTransactionStateIDColumn) = value
            End Set
        End Property
        
        Public Function IsfldTransactionStateIDNull() As Boolean
            Return Me.IsNull(Me.m_dtTRANSACTION.fldTransactionStateIDColumn)
        End Function
        
        Public Sub SetfldTransactionStateIDNull()
            Me(Me.m_dtTRANSACTION.fldTransactionStateIDColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Property fldTransactionSold As Boolean
            Get
                Try 
                    Return CType(Me(Me.m_dtTRANSACTION.fldTransactionSoldColumn),Boolean)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'fldTransactionSold' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtTRANSACTION.fldTransactionSoldColumn) = value
            End Set
        End Property
        
        Public Function IsfldTransactionSoldNull() As Boolean
            Return Me.IsNull(Me.m_dtTRANSACTION.fldTransactionSoldColumn)
        End Function
        
        Public Sub SetfldTransactionSoldNull()
            Me(Me.m_dtTRANSACTION.fldTransactionSoldColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Property fldTransactionPC As String
            Get
                Try 
                    Return CType(Me(Me.m_dtTRANSACTION.fldTransactionPCColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'fldTransactionPC' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtTRANSACTION.fldTransactionPCColumn) = value
            End Set
        End Property
        
        Public Function IsfldTransactionPCNull() As Boolean
            Return Me.IsNull(Me.m_dtTRANSACTION.fldTransactionPCColumn)
        End Function
        
        Public Sub SetfldTransactionPCNull()
            Me(Me.m_dtTRANSACTION.fldTransactionPCColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Property fldBatchID As Long
            Get
                Try 
                    Return CType(Me(Me.m_dtTRANSACTION.fldBatchIDColumn),Long)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'fldBatchID' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtTRANSACTION.fldBatchIDColumn) = value
            End Set
        End Property
        
        Public Function IsfldBatchIDNull() As Boolean
            Return Me.IsNull(Me.m_dtTRANSACTION.fldBatchIDColumn)
        End Function
        
        Public Sub SetfldBatchIDNull()
            Me(Me.m_dtTRANSACTION.fldBatchIDColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Property fldTrasnactionMark As Boolean
            Get
                Try 
                    Return CType(Me(Me.m_dtTRANSACTION.fldTrasnactionMarkColumn),Boolean)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'fldTrasnactionMark' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtTRANSACTION.fldTrasnactionMarkColumn) = value
            End Set
        End Property
        
        Public Function IsfldTrasnactionMarkNull() As Boolean
            Return Me.IsNull(Me.m_dtTRANSACTION.fldTrasnactionMarkColumn)
        End Function
        
        Public Sub SetfldTrasnactionMarkNull()
            Me(Me.m_dtTRANSACTION.fldTrasnactionMarkColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Property fldTrasnactionNote As String
            Get
                Try 
                    Return CType(Me(Me.m_dtTRANSACTION.fldTrasnactionNoteColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'fldTrasnactionNote' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtTRANSACTION.fldTrasnactionNoteColumn) = value
            End Set
        End Property
        
        Public Function IsfldTrasnactionNoteNull() As Boolean
            Return Me.IsNull(Me.m_dtTRANSACTION.fldTrasnactionNoteColumn)
        End Function
        
        Public Sub SetfldTrasnactionNoteNull()
            Me(Me.m_dtTRANSACTION.fldTrasnactionNoteColumn) = Global.System.Convert.DBNull
        End Sub
        
    End Class
    
End Class
