Imports System.Data.SqlClient
Imports System.ComponentModel

''' <summary>
''' One row of [PosTares]. New objects are new, loaded ones are clean, and every setter but the
''' key's marks the record dirty. The shared Save moves a list through the temp table #Source.
''' </summary>
Public Class DbPcsPosTare
    Implements INotifyPropertyChanged

    Public Const SQLTIMEOUT As Integer = 30
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

#Region "Fields"
    Private m_gPosTareID As Guid
    Private m_strPosTareName As String
    Private m_decPosTareValue As Decimal
    Private m_blnPosTareActive As Boolean
    Private m_intPosTareSortOrder As Nullable(Of Integer)

    Private m_blnIsNew As Boolean
    Private m_blnIsDirty As Boolean

    Public Shared ReadOnly EscapedSelectFields As String() = New String() {"[PosTareID]", "[PosTareName]", "[PosTareValue]", "[PosTareActive]", "[PosTareSortOrder]"}
#End Region

#Region "Properties"

    Public Property PosTareID As Guid
        Get
            Return m_gPosTareID
        End Get
        Set(value As Guid)
            If Object.Equals(m_gPosTareID, value) Then Return
            m_gPosTareID = value
            RaisePropertyChanged("PosTareID")
        End Set
    End Property

    Public Property PosTareName As String
        Get
            Return m_strPosTareName
        End Get
        Set(value As String)
            If Object.Equals(m_strPosTareName, value) Then Return
            m_strPosTareName = value
            m_blnIsDirty = True
            RaisePropertyChanged("PosTareName")
        End Set
    End Property

    Public Property PosTareValue As Decimal
        Get
            Return m_decPosTareValue
        End Get
        Set(value As Decimal)
            If Object.Equals(m_decPosTareValue, value) Then Return
            m_decPosTareValue = value
            m_blnIsDirty = True
            RaisePropertyChanged("PosTareValue")
        End Set
    End Property

    Public Property PosTareActive As Boolean
        Get
            Return m_blnPosTareActive
        End Get
        Set(value As Boolean)
            If Object.Equals(m_blnPosTareActive, value) Then Return
            m_blnPosTareActive = value
            m_blnIsDirty = True
            RaisePropertyChanged("PosTareActive")
        End Set
    End Property

    Public Property PosTareSortOrder As Nullable(Of Integer)
        Get
            Return m_intPosTareSortOrder
        End Get
        Set(value As Nullable(Of Integer))
            If Object.Equals(m_intPosTareSortOrder, value) Then Return
            m_intPosTareSortOrder = value
            m_blnIsDirty = True
            RaisePropertyChanged("PosTareSortOrder")
        End Set
    End Property
#End Region

#Region "Constructors"

    Public Sub New()
        m_gPosTareID = Guid.NewGuid()
        m_blnIsNew = True
    End Sub

    ''' <summary>
    ''' Reads by position, in the order of EscapedSelectFields.
    ''' </summary>
    Protected Sub New(drReader As SqlDataReader)
        m_gPosTareID = CType(drReader(0), Guid)
        m_strPosTareName = If(drReader.IsDBNull(1), Nothing, CType(drReader(1), String))
        m_decPosTareValue = CType(drReader(2), Decimal)
        m_blnPosTareActive = CType(drReader(3), Boolean)
        m_intPosTareSortOrder = If(drReader.IsDBNull(4), New Nullable(Of Integer), CType(drReader(4), Integer))
    End Sub

    ''' <summary>
    ''' A column whose ordinal is -1 is skipped and keeps its default.
    ''' </summary>
    Public Sub New(drReader As SqlDataReader, oOrdinals As Ordinals)
        If oOrdinals.FieldPosTareID > -1 Then m_gPosTareID = CType(drReader(oOrdinals.FieldPosTareID), Guid)
        If oOrdinals.FieldPosTareName > -1 Then m_strPosTareName = If(drReader.IsDBNull(oOrdinals.FieldPosTareName), Nothing, CType(drReader(oOrdinals.FieldPosTareName), String))
        If oOrdinals.FieldPosTareValue > -1 Then m_decPosTareValue = CType(drReader(oOrdinals.FieldPosTareValue), Decimal)
        If oOrdinals.FieldPosTareActive > -1 Then m_blnPosTareActive = CType(drReader(oOrdinals.FieldPosTareActive), Boolean)
        If oOrdinals.FieldPosTareSortOrder > -1 Then m_intPosTareSortOrder = If(drReader.IsDBNull(oOrdinals.FieldPosTareSortOrder), New Nullable(Of Integer), CType(drReader(oOrdinals.FieldPosTareSortOrder), Integer))
    End Sub
#End Region

#Region "Helper Classes"

    Public NotInheritable Class Ordinals
        Public FieldPosTareID As Integer
        Public FieldPosTareName As Integer
        Public FieldPosTareValue As Integer
        Public FieldPosTareActive As Integer
        Public FieldPosTareSortOrder As Integer

        Public Sub New(drReader As SqlDataReader, Optional strFieldPrefix As String = Nothing)
            Dim lstFields As New List(Of String)
            For intField As Integer = 0 To drReader.FieldCount - 1
                lstFields.Add(drReader.GetName(intField).ToLower())
            Next
            Me.FieldPosTareID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "PosTareID").ToLower())
            Me.FieldPosTareName = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "PosTareName").ToLower())
            Me.FieldPosTareValue = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "PosTareValue").ToLower())
            Me.FieldPosTareActive = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "PosTareActive").ToLower())
            Me.FieldPosTareSortOrder = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "PosTareSortOrder").ToLower())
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
        scCommand.Parameters(0).Value = m_gPosTareID
        scCommand.Parameters(1).Value = If(m_strPosTareName, DBNull.Value)
        scCommand.Parameters(2).Value = m_decPosTareValue
        scCommand.Parameters(3).Value = m_blnPosTareActive
        scCommand.Parameters(4).Value = If(m_intPosTareSortOrder.HasValue, CType(m_intPosTareSortOrder.Value, Object), DBNull.Value)
    End Sub

    Protected Sub SetParamsUpdate(scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_gPosTareID
        scCommand.Parameters(1).Value = If(m_strPosTareName, DBNull.Value)
        scCommand.Parameters(2).Value = m_decPosTareValue
        scCommand.Parameters(3).Value = m_blnPosTareActive
        scCommand.Parameters(4).Value = If(m_intPosTareSortOrder.HasValue, CType(m_intPosTareSortOrder.Value, Object), DBNull.Value)
    End Sub

    Protected Sub SetRowMerge(drRow As DataRow)
        drRow(0) = m_gPosTareID
        drRow(1) = If(m_strPosTareName, DBNull.Value)
        drRow(2) = m_decPosTareValue
        drRow(3) = m_blnPosTareActive
        drRow(4) = If(m_intPosTareSortOrder.HasValue, CType(m_intPosTareSortOrder.Value, Object), DBNull.Value)
        drRow(5) = m_blnIsDirty
    End Sub
#End Region

#Region "Loaders"

    Public Shared Function LoadAll(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsPosTare)
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    Public Shared Function LoadByID(gPosTareID As Guid, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As DbPcsPosTare
        Using scCommand As SqlCommand = CreateSelect(New String() {"[PosTareID] = @PosTareID"}, New SqlParameter() {CreateParam("@PosTareID", SqlDbType.UniqueIdentifier, gPosTareID)}, Nothing, scConnection, stTransaction)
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

    ''' <summary>
    ''' Only new or dirty records are uploaded; nothing else in the table is touched.
    ''' </summary>
    Public Shared Function Save(lstRecords As List(Of DbPcsPosTare), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Changes
        Dim llstRecords As New LinkedList(Of DbPcsPosTare)
        For Each oRecord As DbPcsPosTare In lstRecords
            If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then llstRecords.AddLast(oRecord)
        Next
        Return BulkMerge(llstRecords.ToArray(), True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Creates #Source, uploads the records, merges them, then drops #Source. Inside a caller's
    ''' transaction the drop is skipped after a failure, which the rollback undoes.
    ''' </summary>
    Protected Shared Function BulkMerge(atRecords As DbPcsPosTare(), blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As Changes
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

        For Each oRecord As DbPcsPosTare In atRecords
            oRecord.m_blnIsNew = False
            oRecord.m_blnIsDirty = False
        Next
        Return oChanges
    End Function

    Protected Shared Function ProcessMerge(atRecords As DbPcsPosTare(), scMerge As SqlCommand) As Changes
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

    Protected Shared Sub UploadMergeRecordsToTemp(atRecords As DbPcsPosTare(), scConnection As SqlConnection, stTransaction As SqlTransaction)
        Using dt As DataTable = CreateBulkMergeTable()
            Dim drRow As DataRow
            For Each oRecord As DbPcsPosTare In atRecords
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
        Const strSQL As String = "CREATE TABLE [#Source] ([PosTareID] UNIQUEIDENTIFIER, [PosTareName] NVARCHAR(MAX), [PosTareValue] DECIMAL(29, 9), [PosTareActive] BIT, [PosTareSortOrder] INT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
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
        Dim dt As New DataTable("PosTares")
        dt.Columns.Add("PosTareID", GetType(Guid))
        dt.Columns.Add("PosTareName", GetType(String))
        dt.Columns.Add("PosTareValue", GetType(Decimal))
        dt.Columns.Add("PosTareActive", GetType(Boolean))
        dt.Columns.Add("PosTareSortOrder", GetType(Integer))
        dt.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        Return dt
    End Function
#End Region

#Region "Data access helper functions"

    Protected Shared Function LoadFromCommand(scCommand As SqlCommand) As DbPcsPosTare
        Dim oRecord As DbPcsPosTare = Nothing
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                If drReader.Read() Then oRecord = New DbPcsPosTare(drReader)
            Finally
                drReader.Close()
            End Try
        End Using
        Return oRecord
    End Function

    Protected Shared Function LoadFromCommandList(scCommand As SqlCommand) As List(Of DbPcsPosTare)
        Dim lstRecords As New List(Of DbPcsPosTare)
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                While drReader.Read()
                    lstRecords.Add(New DbPcsPosTare(drReader))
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
        strSQL &= String.Join(", ", EscapedSelectFields) & vbCrLf & "FROM [PosTares]"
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
        Const strSQL As String = "INSERT INTO [PosTares] ([PosTareID], [PosTareName], [PosTareValue], [PosTareActive], [PosTareSortOrder])" & vbCrLf & "VALUES (@PosTareID, @PosTareName, @PosTareValue, @PosTareActive, @PosTareSortOrder)"
        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@PosTareID", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@PosTareName", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@PosTareValue", SqlDbType.Decimal)
        scCommand.Parameters.Add("@PosTareActive", SqlDbType.Bit)
        scCommand.Parameters.Add("@PosTareSortOrder", SqlDbType.Int)
        Return scCommand
    End Function

    Protected Shared Function CreateUpdate(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Const strSQL As String = "UPDATE [PosTares]" & vbCrLf & "SET [PosTareName] = @PosTareName, [PosTareValue] = @PosTareValue, [PosTareActive] = @PosTareActive, [PosTareSortOrder] = @PosTareSortOrder" & vbCrLf & "WHERE ([PosTareID] = @PosTareID)"
        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@PosTareID", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@PosTareName", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@PosTareValue", SqlDbType.Decimal)
        scCommand.Parameters.Add("@PosTareActive", SqlDbType.Bit)
        scCommand.Parameters.Add("@PosTareSortOrder", SqlDbType.Int)
        Return scCommand
    End Function

    ''' <summary>
    ''' Rows pair on the key. A matched row is updated only when its __MODIFIED__ flag is set, and
    ''' with delete on, every row missing from #Source is removed.
    ''' </summary>
    Protected Shared Function CreateBulkMerge(blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbCrLf
        strSQL &= "MERGE INTO [PosTares] AS d" & vbCrLf & "USING [#Source] AS s" & vbCrLf & "ON (d.[PosTareID] = s.[PosTareID])" & vbCrLf
        If blnInsert Then
            strSQL &= "WHEN NOT MATCHED BY TARGET" & vbCrLf & "    THEN INSERT ([PosTareID], [PosTareName], [PosTareValue], [PosTareActive], [PosTareSortOrder])" & vbCrLf & "    VALUES (s.[PosTareID], s.[PosTareName], s.[PosTareValue], s.[PosTareActive], s.[PosTareSortOrder])" & vbCrLf
        End If
        If blnDelete Then
            strSQL &= "WHEN NOT MATCHED BY SOURCE" & vbCrLf & "    THEN DELETE" & vbCrLf
        End If
        If blnUpdate Then
            strSQL &= "WHEN MATCHED AND [" & BULK_MERGE_MODIFIED_FLAG_FIELD & "] = 1" & vbCrLf & "    THEN UPDATE SET d.[PosTareName] = s.[PosTareName], d.[PosTareValue] = s.[PosTareValue], d.[PosTareActive] = s.[PosTareActive], d.[PosTareSortOrder] = s.[PosTareSortOrder]" & vbCrLf
        End If
        strSQL &= "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbCrLf
        strSQL &= "SELECT * FROM @Output"
        Return New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
    End Function
#End Region

#Region "Selector Methods"
    ' NULL sort orders come first; equal ones are ordered by value.
    Public Shared Function LoadAllActiveSorted(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsPosTare)
        Using scCommand As SqlCommand = CreateSelect(New String() {"[PosTareActive] = 1"}, Nothing, New String() {"[PosTareSortOrder] ASC", "[PosTareValue] ASC"}, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function
#End Region

End Class
