Imports System.Data.SqlClient
Imports System.ComponentModel

''' <summary>
''' One row of [PosTillCounts]. New objects are new, loaded ones are clean, and every setter but the
''' key's marks the record dirty. The shared Save moves a list through the temp table #Source.
''' </summary>
Public Class DbPcsPosTillCount
    Implements INotifyPropertyChanged

    Public Const SQLTIMEOUT As Integer = 30
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

#Region "Fields"
    Private m_intTillCountID As Integer
    Private m_lngfldSalesShiftID As Long
    Private m_intDenominationID As Integer
    Private m_intCount As Integer
    Private m_decValue As Decimal
    Private m_decTotalValue As Nullable(Of Decimal)

    Private m_blnIsNew As Boolean
    Private m_blnIsDirty As Boolean

    Public Shared ReadOnly EscapedSelectFields As String() = New String() {"[TillCountID]", "[fldSalesShiftID]", "[DenominationID]", "[Count]", "[Value]", "[TotalValue]"}
#End Region

#Region "Properties"

    Public Property TillCountID As Integer
        Get
            Return m_intTillCountID
        End Get
        Set(value As Integer)
            If Object.Equals(m_intTillCountID, value) Then Return
            m_intTillCountID = value
            RaisePropertyChanged("TillCountID")
        End Set
    End Property

    Public Property fldSalesShiftID As Long
        Get
            Return m_lngfldSalesShiftID
        End Get
        Set(value As Long)
            If Object.Equals(m_lngfldSalesShiftID, value) Then Return
            m_lngfldSalesShiftID = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldSalesShiftID")
        End Set
    End Property

    Public Property DenominationID As Integer
        Get
            Return m_intDenominationID
        End Get
        Set(value As Integer)
            If Object.Equals(m_intDenominationID, value) Then Return
            m_intDenominationID = value
            m_blnIsDirty = True
            RaisePropertyChanged("DenominationID")
        End Set
    End Property

    Public Property Count As Integer
        Get
            Return m_intCount
        End Get
        Set(value As Integer)
            If Object.Equals(m_intCount, value) Then Return
            m_intCount = value
            m_blnIsDirty = True
            RaisePropertyChanged("Count")
        End Set
    End Property

    Public Property Value As Decimal
        Get
            Return m_decValue
        End Get
        Set(value As Decimal)
            If Object.Equals(m_decValue, value) Then Return
            m_decValue = value
            m_blnIsDirty = True
            RaisePropertyChanged("Value")
        End Set
    End Property

    Public Property TotalValue As Nullable(Of Decimal)
        Get
            Return m_decTotalValue
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decTotalValue, value) Then Return
            m_decTotalValue = value
            m_blnIsDirty = True
            RaisePropertyChanged("TotalValue")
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
        m_intTillCountID = CType(drReader(0), Integer)
        m_lngfldSalesShiftID = CType(drReader(1), Long)
        m_intDenominationID = CType(drReader(2), Integer)
        m_intCount = CType(drReader(3), Integer)
        m_decValue = CType(drReader(4), Decimal)
        m_decTotalValue = If(drReader.IsDBNull(5), New Nullable(Of Decimal), CType(drReader(5), Decimal))
    End Sub

    ''' <summary>
    ''' A column whose ordinal is -1 is skipped and keeps its default.
    ''' </summary>
    Public Sub New(drReader As SqlDataReader, oOrdinals As Ordinals)
        If oOrdinals.FieldTillCountID > -1 Then m_intTillCountID = CType(drReader(oOrdinals.FieldTillCountID), Integer)
        If oOrdinals.FieldfldSalesShiftID > -1 Then m_lngfldSalesShiftID = CType(drReader(oOrdinals.FieldfldSalesShiftID), Long)
        If oOrdinals.FieldDenominationID > -1 Then m_intDenominationID = CType(drReader(oOrdinals.FieldDenominationID), Integer)
        If oOrdinals.FieldCount > -1 Then m_intCount = CType(drReader(oOrdinals.FieldCount), Integer)
        If oOrdinals.FieldValue > -1 Then m_decValue = CType(drReader(oOrdinals.FieldValue), Decimal)
        If oOrdinals.FieldTotalValue > -1 Then m_decTotalValue = If(drReader.IsDBNull(oOrdinals.FieldTotalValue), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldTotalValue), Decimal))
    End Sub
#End Region

#Region "Helper Classes"

    Public NotInheritable Class Ordinals
        Public FieldTillCountID As Integer
        Public FieldfldSalesShiftID As Integer
        Public FieldDenominationID As Integer
        Public FieldCount As Integer
        Public FieldValue As Integer
        Public FieldTotalValue As Integer

        Public Sub New(drReader As SqlDataReader, Optional strFieldPrefix As String = Nothing)
            Dim lstFields As New List(Of String)
            For intField As Integer = 0 To drReader.FieldCount - 1
                lstFields.Add(drReader.GetName(intField).ToLower())
            Next
            Me.FieldTillCountID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "TillCountID").ToLower())
            Me.FieldfldSalesShiftID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSalesShiftID").ToLower())
            Me.FieldDenominationID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "DenominationID").ToLower())
            Me.FieldCount = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "Count").ToLower())
            Me.FieldValue = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "Value").ToLower())
            Me.FieldTotalValue = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "TotalValue").ToLower())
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
        scCommand.Parameters(1).Value = m_intDenominationID
        scCommand.Parameters(2).Value = m_intCount
        scCommand.Parameters(3).Value = m_decValue
        scCommand.Parameters(4).Value = If(m_decTotalValue.HasValue, CType(m_decTotalValue.Value, Object), DBNull.Value)
    End Sub

    Protected Sub SetParamsUpdate(scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_intTillCountID
        scCommand.Parameters(1).Value = m_lngfldSalesShiftID
        scCommand.Parameters(2).Value = m_intDenominationID
        scCommand.Parameters(3).Value = m_intCount
        scCommand.Parameters(4).Value = m_decValue
        scCommand.Parameters(5).Value = If(m_decTotalValue.HasValue, CType(m_decTotalValue.Value, Object), DBNull.Value)
    End Sub

    Protected Sub SetRowMerge(drRow As DataRow)
        drRow(0) = m_intTillCountID
        drRow(1) = m_lngfldSalesShiftID
        drRow(2) = m_intDenominationID
        drRow(3) = m_intCount
        drRow(4) = m_decValue
        drRow(5) = If(m_decTotalValue.HasValue, CType(m_decTotalValue.Value, Object), DBNull.Value)
        drRow(6) = m_blnIsDirty
    End Sub
#End Region

#Region "Loaders"

    Public Shared Function LoadAll(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsPosTillCount)
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    Public Shared Function LoadByID(intTillCountID As Integer, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As DbPcsPosTillCount
        Using scCommand As SqlCommand = CreateSelect(New String() {"[TillCountID] = @TillCountID"}, New SqlParameter() {CreateParam("@TillCountID", SqlDbType.Int, intTillCountID)}, Nothing, scConnection, stTransaction)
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
                Using drReader As SqlDataReader = scCommand.ExecuteReader()
                    Try
                        If drReader.Read() Then TillCountID = drReader(0)
                    Finally
                        drReader.Close()
                    End Try
                End Using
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

    ''' <summary>
    ''' Only new or dirty records are uploaded; nothing else in the table is touched.
    ''' </summary>
    Public Shared Function Save(lstRecords As List(Of DbPcsPosTillCount), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Changes
        Dim llstRecords As New LinkedList(Of DbPcsPosTillCount)
        For Each oRecord As DbPcsPosTillCount In lstRecords
            If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then llstRecords.AddLast(oRecord)
        Next
        Return BulkMerge(llstRecords.ToArray(), True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Creates #Source, uploads the records, merges them, then drops #Source. Inside a caller's
    ''' transaction the drop is skipped after a failure, which the rollback undoes.
    ''' </summary>
    Protected Shared Function BulkMerge(atRecords As DbPcsPosTillCount(), blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As Changes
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

        For Each oRecord As DbPcsPosTillCount In atRecords
            oRecord.m_blnIsNew = False
            oRecord.m_blnIsDirty = False
        Next
        Return oChanges
    End Function

    Protected Shared Function ProcessMerge(atRecords As DbPcsPosTillCount(), scMerge As SqlCommand) As Changes
        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer
        Using drChanges As SqlDataReader = scMerge.ExecuteReader()
            Try
                While drChanges.Read()
                    ' A deleted row has no source row, so its index is NULL.
                    If Not drChanges.IsDBNull(2) Then atRecords(CInt(drChanges(2))).TillCountID = drChanges(0)
                    Select Case CStr(drChanges(1)).ToLowerInvariant()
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

    Protected Shared Sub UploadMergeRecordsToTemp(atRecords As DbPcsPosTillCount(), scConnection As SqlConnection, stTransaction As SqlTransaction)
        Using dt As DataTable = CreateBulkMergeTable()
            Dim drRow As DataRow
            For Each oRecord As DbPcsPosTillCount In atRecords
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
        Const strSQL As String = "CREATE TABLE [#Source] ([TillCountID] INT, [fldSalesShiftID] BIGINT, [DenominationID] INT, [Count] INT, [Value] DECIMAL(29, 9), [TotalValue] DECIMAL(29, 9), [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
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
        Dim dt As New DataTable("PosTillCounts")
        dt.Columns.Add("TillCountID", GetType(Integer))
        dt.Columns.Add("fldSalesShiftID", GetType(Long))
        dt.Columns.Add("DenominationID", GetType(Integer))
        dt.Columns.Add("Count", GetType(Integer))
        dt.Columns.Add("Value", GetType(Decimal))
        dt.Columns.Add("TotalValue", GetType(Decimal))
        dt.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        Return dt
    End Function
#End Region

#Region "Data access helper functions"

    Protected Shared Function LoadFromCommand(scCommand As SqlCommand) As DbPcsPosTillCount
        Dim oRecord As DbPcsPosTillCount = Nothing
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                If drReader.Read() Then oRecord = New DbPcsPosTillCount(drReader)
            Finally
                drReader.Close()
            End Try
        End Using
        Return oRecord
    End Function

    Protected Shared Function LoadFromCommandList(scCommand As SqlCommand) As List(Of DbPcsPosTillCount)
        Dim lstRecords As New List(Of DbPcsPosTillCount)
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                While drReader.Read()
                    lstRecords.Add(New DbPcsPosTillCount(drReader))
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
        strSQL &= String.Join(", ", EscapedSelectFields) & vbCrLf & "FROM [PosTillCounts]"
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
        Const strSQL As String = "DECLARE @Output TABLE([TillCountID] INT);" & vbCrLf & "INSERT INTO [PosTillCounts] ([fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue])" & vbCrLf & "OUTPUT INSERTED.[TillCountID] INTO @Output" & vbCrLf & "VALUES (@fldSalesShiftID, @DenominationID, @Count, @Value, @TotalValue);" & vbCrLf & "SELECT * FROM @Output"
        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@DenominationID", SqlDbType.Int)
        scCommand.Parameters.Add("@Count", SqlDbType.Int)
        scCommand.Parameters.Add("@Value", SqlDbType.Decimal)
        scCommand.Parameters.Add("@TotalValue", SqlDbType.Decimal)
        Return scCommand
    End Function

    Protected Shared Function CreateUpdate(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Const strSQL As String = "UPDATE [PosTillCounts]" & vbCrLf & "SET [fldSalesShiftID] = @fldSalesShiftID, [DenominationID] = @DenominationID, [Count] = @Count, [Value] = @Value, [TotalValue] = @TotalValue" & vbCrLf & "WHERE ([TillCountID] = @TillCountID)"
        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@TillCountID", SqlDbType.Int)
        scCommand.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@DenominationID", SqlDbType.Int)
        scCommand.Parameters.Add("@Count", SqlDbType.Int)
        scCommand.Parameters.Add("@Value", SqlDbType.Decimal)
        scCommand.Parameters.Add("@TotalValue", SqlDbType.Decimal)
        Return scCommand
    End Function

    ''' <summary>
    ''' Rows pair on the key. A matched row is updated only when its __MODIFIED__ flag is set, and
    ''' with delete on, every row missing from #Source is removed.
    ''' </summary>
    Protected Shared Function CreateBulkMerge(blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "DECLARE @Output TABLE([TillCountID] INT, [__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbCrLf
        strSQL &= "MERGE INTO [PosTillCounts] AS d" & vbCrLf & "USING [#Source] AS s" & vbCrLf & "ON (d.[TillCountID] = s.[TillCountID])" & vbCrLf
        If blnInsert Then
            strSQL &= "WHEN NOT MATCHED BY TARGET" & vbCrLf & "    THEN INSERT ([fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue])" & vbCrLf & "    VALUES (s.[fldSalesShiftID], s.[DenominationID], s.[Count], s.[Value], s.[TotalValue])" & vbCrLf
        End If
        If blnDelete Then
            strSQL &= "WHEN NOT MATCHED BY SOURCE" & vbCrLf & "    THEN DELETE" & vbCrLf
        End If
        If blnUpdate Then
            strSQL &= "WHEN MATCHED AND [" & BULK_MERGE_MODIFIED_FLAG_FIELD & "] = 1" & vbCrLf & "    THEN UPDATE SET d.[fldSalesShiftID] = s.[fldSalesShiftID], d.[DenominationID] = s.[DenominationID], d.[Count] = s.[Count], d.[Value] = s.[Value], d.[TotalValue] = s.[TotalValue]" & vbCrLf
        End If
        strSQL &= "OUTPUT INSERTED.[TillCountID], $action, s.[__RecordIndex__] INTO @Output;" & vbCrLf
        strSQL &= "SELECT * FROM @Output"
        Return New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
    End Function
#End Region

#Region "Selector Methods"
    Public Shared Function LoadByShiftID(lngShiftID As Long, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsPosTillCount)
        Using scCommand As SqlCommand = CreateSelect(New String() {"[fldSalesShiftID] = @fldSalesShiftID"}, New SqlParameter() {CreateParam("@fldSalesShiftID", SqlDbType.BigInt, lngShiftID)}, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function
#End Region

End Class
