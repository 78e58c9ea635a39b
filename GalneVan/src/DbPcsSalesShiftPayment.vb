Imports System.Data.SqlClient
Imports System.ComponentModel

''' <summary>
''' One row of [SalesShiftPayments]. New objects are new, loaded ones are clean, and every setter but the
''' key's marks the record dirty. The shared Save moves a list through the temp table #Source.
''' </summary>
Public Class DbPcsSalesShiftPayment
    Implements INotifyPropertyChanged

    Public Const SQLTIMEOUT As Integer = 30
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

#Region "Fields"
    Private m_lngfldSalesShiftID As Long
    Private m_lngfldPaymentID As Long
    Private m_decfldSalesShiftPaymentAmount As Decimal
    Private m_decfldSalesShiftPaymentDiffrence As Decimal
    Private m_decfldSalesShiftCountedAmount As Nullable(Of Decimal)
    Private m_decfldSalesShiftPaymentCollected As Nullable(Of Decimal)

    Private m_blnIsNew As Boolean
    Private m_blnIsDirty As Boolean

    Public Shared ReadOnly EscapedSelectFields As String() = New String() {"[fldSalesShiftID]", "[fldPaymentID]", "[fldSalesShiftPaymentAmount]", "[fldSalesShiftPaymentDiffrence]", "[fldSalesShiftCountedAmount]", "[fldSalesShiftPaymentCollected]"}
#End Region

#Region "Properties"

    Public Property fldSalesShiftID As Long
        Get
            Return m_lngfldSalesShiftID
        End Get
        Set(value As Long)
            If Object.Equals(m_lngfldSalesShiftID, value) Then Return
            m_lngfldSalesShiftID = value
            RaisePropertyChanged("fldSalesShiftID")
        End Set
    End Property

    Public Property fldPaymentID As Long
        Get
            Return m_lngfldPaymentID
        End Get
        Set(value As Long)
            If Object.Equals(m_lngfldPaymentID, value) Then Return
            m_lngfldPaymentID = value
            RaisePropertyChanged("fldPaymentID")
        End Set
    End Property

    Public Property fldSalesShiftPaymentAmount As Decimal
        Get
            Return m_decfldSalesShiftPaymentAmount
        End Get
        Set(value As Decimal)
            If Object.Equals(m_decfldSalesShiftPaymentAmount, value) Then Return
            m_decfldSalesShiftPaymentAmount = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldSalesShiftPaymentAmount")
        End Set
    End Property

    Public Property fldSalesShiftPaymentDiffrence As Decimal
        Get
            Return m_decfldSalesShiftPaymentDiffrence
        End Get
        Set(value As Decimal)
            If Object.Equals(m_decfldSalesShiftPaymentDiffrence, value) Then Return
            m_decfldSalesShiftPaymentDiffrence = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldSalesShiftPaymentDiffrence")
        End Set
    End Property

    Public Property fldSalesShiftCountedAmount As Nullable(Of Decimal)
        Get
            Return m_decfldSalesShiftCountedAmount
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decfldSalesShiftCountedAmount, value) Then Return
            m_decfldSalesShiftCountedAmount = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldSalesShiftCountedAmount")
        End Set
    End Property

    Public Property fldSalesShiftPaymentCollected As Nullable(Of Decimal)
        Get
            Return m_decfldSalesShiftPaymentCollected
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decfldSalesShiftPaymentCollected, value) Then Return
            m_decfldSalesShiftPaymentCollected = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldSalesShiftPaymentCollected")
        End Set
    End Property
#End Region

#Region "Constructors"

    Public Sub New()
        m_blnIsNew = True
    End Sub

    ''' <summary>
    ''' Reads by position, in the order of EscapedSelectFields.
    ''' </summary>
    Protected Sub New(drReader As SqlDataReader)
        m_lngfldSalesShiftID = CType(drReader(0), Long)
        m_lngfldPaymentID = CType(drReader(1), Long)
        m_decfldSalesShiftPaymentAmount = CType(drReader(2), Decimal)
        m_decfldSalesShiftPaymentDiffrence = CType(drReader(3), Decimal)
        m_decfldSalesShiftCountedAmount = If(drReader.IsDBNull(4), New Nullable(Of Decimal), CType(drReader(4), Decimal))
        m_decfldSalesShiftPaymentCollected = If(drReader.IsDBNull(5), New Nullable(Of Decimal), CType(drReader(5), Decimal))
    End Sub

    ''' <summary>
    ''' A column whose ordinal is -1 is skipped and keeps its default.
    ''' </summary>
    Public Sub New(drReader As SqlDataReader, oOrdinals As Ordinals)
        If oOrdinals.FieldfldSalesShiftID > -1 Then m_lngfldSalesShiftID = CType(drReader(oOrdinals.FieldfldSalesShiftID), Long)
        If oOrdinals.FieldfldPaymentID > -1 Then m_lngfldPaymentID = CType(drReader(oOrdinals.FieldfldPaymentID), Long)
        If oOrdinals.FieldfldSalesShiftPaymentAmount > -1 Then m_decfldSalesShiftPaymentAmount = CType(drReader(oOrdinals.FieldfldSalesShiftPaymentAmount), Decimal)
        If oOrdinals.FieldfldSalesShiftPaymentDiffrence > -1 Then m_decfldSalesShiftPaymentDiffrence = CType(drReader(oOrdinals.FieldfldSalesShiftPaymentDiffrence), Decimal)
        If oOrdinals.FieldfldSalesShiftCountedAmount > -1 Then m_decfldSalesShiftCountedAmount = If(drReader.IsDBNull(oOrdinals.FieldfldSalesShiftCountedAmount), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldfldSalesShiftCountedAmount), Decimal))
        If oOrdinals.FieldfldSalesShiftPaymentCollected > -1 Then m_decfldSalesShiftPaymentCollected = If(drReader.IsDBNull(oOrdinals.FieldfldSalesShiftPaymentCollected), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldfldSalesShiftPaymentCollected), Decimal))
    End Sub
#End Region

#Region "Helper Classes"

    Public NotInheritable Class Ordinals
        Public FieldfldSalesShiftID As Integer
        Public FieldfldPaymentID As Integer
        Public FieldfldSalesShiftPaymentAmount As Integer
        Public FieldfldSalesShiftPaymentDiffrence As Integer
        Public FieldfldSalesShiftCountedAmount As Integer
        Public FieldfldSalesShiftPaymentCollected As Integer

        Public Sub New(drReader As SqlDataReader, Optional strFieldPrefix As String = Nothing)
            Dim lstFields As New List(Of String)
            For intField As Integer = 0 To drReader.FieldCount - 1
                lstFields.Add(drReader.GetName(intField).ToLower())
            Next
            Me.FieldfldSalesShiftID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSalesShiftID").ToLower())
            Me.FieldfldPaymentID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldPaymentID").ToLower())
            Me.FieldfldSalesShiftPaymentAmount = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSalesShiftPaymentAmount").ToLower())
            Me.FieldfldSalesShiftPaymentDiffrence = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSalesShiftPaymentDiffrence").ToLower())
            Me.FieldfldSalesShiftCountedAmount = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSalesShiftCountedAmount").ToLower())
            Me.FieldfldSalesShiftPaymentCollected = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSalesShiftPaymentCollected").ToLower())
        End Sub
    End Class

    Public Structure Changes
        Public Total As Integer
        Public Inserted As Integer
        Public Updated As Integer
        Public Deleted As Integer

        Public Sub New(intInserted As Integer, intUpdated As Integer, intDeleted As Integer)
            Me.Total = intInserted + intUpdated + intDeleted
            Me.Inserted = intInserted
            Me.Updated = intUpdated
            Me.Deleted = intDeleted
        End Sub
    End Structure
#End Region

    Protected Sub RaisePropertyChanged(strPropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))
    End Sub

#Region "Set parameters"

    Protected Sub SetParamsInsert(scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_lngfldSalesShiftID
        scCommand.Parameters(1).Value = m_lngfldPaymentID
        scCommand.Parameters(2).Value = m_decfldSalesShiftPaymentAmount
        scCommand.Parameters(3).Value = m_decfldSalesShiftPaymentDiffrence
        scCommand.Parameters(4).Value = If(m_decfldSalesShiftCountedAmount.HasValue, CType(m_decfldSalesShiftCountedAmount.Value, Object), DBNull.Value)
        scCommand.Parameters(5).Value = If(m_decfldSalesShiftPaymentCollected.HasValue, CType(m_decfldSalesShiftPaymentCollected.Value, Object), DBNull.Value)
    End Sub

    Protected Sub SetParamsUpdate(scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_lngfldSalesShiftID
        scCommand.Parameters(1).Value = m_lngfldPaymentID
        scCommand.Parameters(2).Value = m_decfldSalesShiftPaymentAmount
        scCommand.Parameters(3).Value = m_decfldSalesShiftPaymentDiffrence
        scCommand.Parameters(4).Value = If(m_decfldSalesShiftCountedAmount.HasValue, CType(m_decfldSalesShiftCountedAmount.Value, Object), DBNull.Value)
        scCommand.Parameters(5).Value = If(m_decfldSalesShiftPaymentCollected.HasValue, CType(m_decfldSalesShiftPaymentCollected.Value, Object), DBNull.Value)
    End Sub

    Protected Sub SetRowMerge(drRow As DataRow)
        drRow(0) = m_lngfldSalesShiftID
        drRow(1) = m_lngfldPaymentID
        drRow(2) = m_decfldSalesShiftPaymentAmount
        drRow(3) = m_decfldSalesShiftPaymentDiffrence
        drRow(4) = If(m_decfldSalesShiftCountedAmount.HasValue, CType(m_decfldSalesShiftCountedAmount.Value, Object), DBNull.Value)
        drRow(5) = If(m_decfldSalesShiftPaymentCollected.HasValue, CType(m_decfldSalesShiftPaymentCollected.Value, Object), DBNull.Value)
        drRow(6) = m_blnIsDirty
    End Sub
#End Region

#Region "Loaders"

    Public Shared Function LoadAll(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsSalesShiftPayment)
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    Public Shared Function LoadByID(lngfldSalesShiftID As Long, lngfldPaymentID As Long, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As DbPcsSalesShiftPayment
        Using scCommand As SqlCommand = CreateSelect(New String() {"[fldSalesShiftID] = @fldSalesShiftID", "[fldPaymentID] = @fldPaymentID"}, New SqlParameter() {CreateParam("@fldSalesShiftID", SqlDbType.BigInt, lngfldSalesShiftID), CreateParam("@fldPaymentID", SqlDbType.BigInt, lngfldPaymentID)}, Nothing, scConnection, stTransaction)
            Return LoadFromCommand(scCommand)
        End Using
    End Function
#End Region

#Region "Savers"

    ''' <summary>
    ''' Inserts a new record, updates a dirty one and sends nothing for a clean one.
    ''' </summary>
    Public Sub Save(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing)
        If m_blnIsNew Then
            Using scCommand As SqlCommand = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scCommand)
                scCommand.ExecuteNonQuery()
            End Using
        ElseIf m_blnIsDirty Then
            Using scCommand As SqlCommand = CreateUpdate(scConnection, stTransaction)
                SetParamsUpdate(scCommand)
                scCommand.ExecuteNonQuery()
            End Using
        Else
            Return
        End If
        m_blnIsNew = False
        m_blnIsDirty = False
    End Sub

    Public Async Function SaveAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task
        If m_blnIsNew Then
            Using scCommand As SqlCommand = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scCommand)
                Await scCommand.ExecuteNonQueryAsync()
            End Using
        ElseIf m_blnIsDirty Then
            Using scCommand As SqlCommand = CreateUpdate(scConnection, stTransaction)
                SetParamsUpdate(scCommand)
                Await scCommand.ExecuteNonQueryAsync()
            End Using
        Else
            Return
        End If
        m_blnIsNew = False
        m_blnIsDirty = False
    End Function

    ''' <summary>
    ''' Only new or dirty records are uploaded; nothing else in the table is touched.
    ''' </summary>
    Public Shared Function Save(lstRecords As List(Of DbPcsSalesShiftPayment), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Changes
        Dim llstRecords As New LinkedList(Of DbPcsSalesShiftPayment)
        For Each oRecord As DbPcsSalesShiftPayment In lstRecords
            If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then llstRecords.AddLast(oRecord)
        Next
        Return BulkMerge(llstRecords.ToArray(), True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Creates #Source, uploads the records, merges them, then drops #Source. Inside a caller's
    ''' transaction the drop is skipped after a failure, which the rollback undoes.
    ''' </summary>
    Protected Shared Function BulkMerge(atRecords As DbPcsSalesShiftPayment(), blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As Changes
        Dim oChanges As Changes
        Dim oException As Exception = Nothing

        CreateMergeSourceTempTable(scConnection, stTransaction)
        Try
            UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)
            Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, scConnection, stTransaction)
                oChanges = ProcessMerge(atRecords, scMerge)
            End Using
        Catch oEx As Exception
            oException = oEx
        Finally
            If oException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try
        If oException IsNot Nothing Then Throw oException

        For Each oRecord As DbPcsSalesShiftPayment In atRecords
            oRecord.m_blnIsNew = False
            oRecord.m_blnIsDirty = False
        Next
        Return oChanges
    End Function

    Protected Shared Function ProcessMerge(atRecords As DbPcsSalesShiftPayment(), scMerge As SqlCommand) As Changes
        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer
        Using drChanges As SqlDataReader = scMerge.ExecuteReader()
            Try
                While drChanges.Read()
                    Select Case CStr(drChanges(0)).ToLowerInvariant()
                        Case "insert"
                            intInserted += 1
                        Case "update"
                            intUpdated += 1
                        Case "delete"
                            intDeleted += 1
                    End Select
                End While
            Finally
                drChanges.Close()
            End Try
        End Using
        Return New Changes(intInserted, intUpdated, intDeleted)
    End Function

    Protected Shared Sub UploadMergeRecordsToTemp(atRecords As DbPcsSalesShiftPayment(), scConnection As SqlConnection, stTransaction As SqlTransaction)
        Using dt As DataTable = CreateBulkMergeTable()
            Dim drRow As DataRow
            For Each oRecord As DbPcsSalesShiftPayment In atRecords
                drRow = dt.NewRow()
                oRecord.SetRowMerge(drRow)
                dt.Rows.Add(drRow)
            Next
            Using bc As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                bc.DestinationTableName = "#Source"
                ' Mapped by name: [__RecordIndex__] has no source column and numbers the rows from 0.
                For Each oColumn As DataColumn In dt.Columns
                    bc.ColumnMappings.Add(New SqlBulkCopyColumnMapping(oColumn.ColumnName, oColumn.ColumnName))
                Next
                bc.WriteToServer(dt)
            End Using
        End Using
    End Sub

    Protected Shared Sub CreateMergeSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
        Const strSQL As String = "CREATE TABLE [#Source] ([fldSalesShiftID] BIGINT, [fldPaymentID] BIGINT, [fldSalesShiftPaymentAmount] MONEY, [fldSalesShiftPaymentDiffrence] MONEY, [fldSalesShiftCountedAmount] MONEY, [fldSalesShiftPaymentCollected] MONEY, [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
        Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    Protected Shared Sub DropSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
        Using scCommand As New SqlCommand("DROP TABLE [#Source]", scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    Protected Shared Function CreateBulkMergeTable() As DataTable
        Dim dt As New DataTable("SalesShiftPayments")
        dt.Columns.Add("fldSalesShiftID", GetType(Long))
        dt.Columns.Add("fldPaymentID", GetType(Long))
        dt.Columns.Add("fldSalesShiftPaymentAmount", GetType(Decimal))
        dt.Columns.Add("fldSalesShiftPaymentDiffrence", GetType(Decimal))
        dt.Columns.Add("fldSalesShiftCountedAmount", GetType(Decimal))
        dt.Columns.Add("fldSalesShiftPaymentCollected", GetType(Decimal))
        dt.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        Return dt
    End Function
#End Region

#Region "Data access helper functions"

    Protected Shared Function LoadFromCommand(scCommand As SqlCommand) As DbPcsSalesShiftPayment
        Dim oRecord As DbPcsSalesShiftPayment = Nothing
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                If drReader.Read() Then oRecord = New DbPcsSalesShiftPayment(drReader)
            Finally
                drReader.Close()
            End Try
        End Using
        Return oRecord
    End Function

    Protected Shared Function LoadFromCommandList(scCommand As SqlCommand) As List(Of DbPcsSalesShiftPayment)
        Dim lstRecords As New List(Of DbPcsSalesShiftPayment)
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                While drReader.Read()
                    lstRecords.Add(New DbPcsSalesShiftPayment(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using
        Return lstRecords
    End Function

    Protected Shared Function CreateParam(strName As String, sdtType As SqlDbType, objValue As Object) As SqlParameter
        Return New SqlParameter(strName, sdtType) With {.Value = objValue}
    End Function

    ''' <summary>
    ''' Conditions are ANDed, each in brackets; values go in through aspParams. A negative limit
    ''' means no TOP clause.
    ''' </summary>
    Protected Shared Function CreateSelect(astrWhere As String(), aspParams As SqlParameter(), astrSort As String(), scConnection As SqlConnection, stTransaction As SqlTransaction, Optional intLimit As Integer = -1) As SqlCommand
        Dim strSQL As String = If(intLimit < 0, "SELECT ", "SELECT TOP (" & intLimit & ") ")
        strSQL &= String.Join(", ", EscapedSelectFields) & vbCrLf & "FROM [SalesShiftPayments]"
        If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then
            strSQL &= vbCrLf & "WHERE (" & String.Join(")" & vbCrLf & "AND (", astrWhere) & ")"
        End If
        If astrSort IsNot Nothing AndAlso astrSort.Length > 0 Then
            strSQL &= vbCrLf & "ORDER BY " & String.Join(", ", astrSort)
        End If
        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then scCommand.Parameters.AddRange(aspParams)
        Return scCommand
    End Function

    Protected Shared Function CreateInsert(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Const strSQL As String = "INSERT INTO [SalesShiftPayments] ([fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected])" & vbCrLf & "VALUES (@fldSalesShiftID, @fldPaymentID, @fldSalesShiftPaymentAmount, @fldSalesShiftPaymentDiffrence, @fldSalesShiftCountedAmount, @fldSalesShiftPaymentCollected)"
        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldPaymentID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldSalesShiftPaymentAmount", SqlDbType.Money)
        scCommand.Parameters.Add("@fldSalesShiftPaymentDiffrence", SqlDbType.Money)
        scCommand.Parameters.Add("@fldSalesShiftCountedAmount", SqlDbType.Money)
        scCommand.Parameters.Add("@fldSalesShiftPaymentCollected", SqlDbType.Money)
        Return scCommand
    End Function

    Protected Shared Function CreateUpdate(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Const strSQL As String = "UPDATE [SalesShiftPayments]" & vbCrLf & "SET [fldSalesShiftPaymentAmount] = @fldSalesShiftPaymentAmount, [fldSalesShiftPaymentDiffrence] = @fldSalesShiftPaymentDiffrence, [fldSalesShiftCountedAmount] = @fldSalesShiftCountedAmount, [fldSalesShiftPaymentCollected] = @fldSalesShiftPaymentCollected" & vbCrLf & "WHERE ([fldSalesShiftID] = @fldSalesShiftID AND [fldPaymentID] = @fldPaymentID)"
        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldPaymentID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldSalesShiftPaymentAmount", SqlDbType.Money)
        scCommand.Parameters.Add("@fldSalesShiftPaymentDiffrence", SqlDbType.Money)
        scCommand.Parameters.Add("@fldSalesShiftCountedAmount", SqlDbType.Money)
        scCommand.Parameters.Add("@fldSalesShiftPaymentCollected", SqlDbType.Money)
        Return scCommand
    End Function

    ''' <summary>
    ''' Rows pair on the key. A matched row is updated only when its __MODIFIED__ flag is set, and
    ''' with delete on, every row missing from #Source is removed.
    ''' </summary>
    Protected Shared Function CreateBulkMerge(blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbCrLf
        strSQL &= "MERGE INTO [SalesShiftPayments] AS d" & vbCrLf & "USING [#Source] AS s" & vbCrLf & "ON (d.[fldSalesShiftID] = s.[fldSalesShiftID] AND d.[fldPaymentID] = s.[fldPaymentID])" & vbCrLf
        If blnInsert Then
            strSQL &= "WHEN NOT MATCHED BY TARGET" & vbCrLf & "    THEN INSERT ([fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected])" & vbCrLf & "    VALUES (s.[fldSalesShiftID], s.[fldPaymentID], s.[fldSalesShiftPaymentAmount], s.[fldSalesShiftPaymentDiffrence], s.[fldSalesShiftCountedAmount], s.[fldSalesShiftPaymentCollected])" & vbCrLf
        End If
        If blnDelete Then
            strSQL &= "WHEN NOT MATCHED BY SOURCE" & vbCrLf & "    THEN DELETE" & vbCrLf
        End If
        If blnUpdate Then
            strSQL &= "WHEN MATCHED AND [" & BULK_MERGE_MODIFIED_FLAG_FIELD & "] = 1" & vbCrLf & "    THEN UPDATE SET d.[fldSalesShiftPaymentAmount] = s.[fldSalesShiftPaymentAmount], d.[fldSalesShiftPaymentDiffrence] = s.[fldSalesShiftPaymentDiffrence], d.[fldSalesShiftCountedAmount] = s.[fldSalesShiftCountedAmount], d.[fldSalesShiftPaymentCollected] = s.[fldSalesShiftPaymentCollected]" & vbCrLf
        End If
        strSQL &= "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbCrLf
        strSQL &= "SELECT * FROM @Output"
        Return New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
    End Function
#End Region

#Region "Selector Methods"
    Public Shared Function LoadBySalesShiftID(lngSalesShiftID As Long, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsSalesShiftPayment)
        Using scCommand As SqlCommand = CreateSelect(New String() {"[fldSalesShiftID] = @fldSalesShiftID"}, New SqlParameter() {CreateParam("@fldSalesShiftID", SqlDbType.BigInt, lngSalesShiftID)}, New String() {"[fldPaymentID] ASC"}, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    Public Shared Async Function LoadBySalesShiftIDPaymentIDAsync(lngSalesShiftID As Long, lngPaymentID As Long, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of DbPcsSalesShiftPayment)
        Using scCommand As SqlCommand = CreateSelect(New String() {"[fldSalesShiftID] = @fldSalesShiftID", "[fldPaymentID] = @fldPaymentID"}, New SqlParameter() {CreateParam("@fldSalesShiftID", SqlDbType.BigInt, lngSalesShiftID), CreateParam("@fldPaymentID", SqlDbType.BigInt, lngPaymentID)}, Nothing, scConnection, stTransaction)
            Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync()
                If Await drReader.ReadAsync() Then Return New DbPcsSalesShiftPayment(drReader)
            End Using
        End Using
        Return Nothing
    End Function

    ''' <summary>
    ''' The amount the shift opened with for this payment method (the float), 0 when none.
    ''' </summary>
    Public Shared Function GetShiftPaymentFloatOpen(lngSalesShiftID As Long, lngPaymentID As Long, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Decimal
        Dim oPayment As DbPcsSalesShiftPayment = LoadByID(lngSalesShiftID, lngPaymentID, scConnection, stTransaction)
        Return If(oPayment Is Nothing, 0D, oPayment.fldSalesShiftPaymentAmount)
    End Function
#End Region

End Class
