Imports System.Data.SqlClient
Imports System.ComponentModel

''' <summary>
''' One row of [PosGs1Overrides]. New objects are new, loaded ones are clean, and every setter but the
''' key's marks the record dirty. The shared Save moves a list through the temp table #Source.
''' </summary>
Public Class DbPcsPosGs1Override
    Implements INotifyPropertyChanged

    Public Const SQLTIMEOUT As Integer = 30
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

#Region "Fields"
    Private m_gPosGs1OverrideID As Guid
    Private m_strPosGs1OverrideAiCode As String
    Private m_intPosGs1OverrideMinLen As Integer
    Private m_intPosGs1OverrideMaxLen As Nullable(Of Integer)
    Private m_blnPosGs1OverrideEnabled As Boolean

    Private m_blnIsNew As Boolean
    Private m_blnIsDirty As Boolean

    Public Shared ReadOnly EscapedSelectFields As String() = New String() {"[PosGs1OverrideID]", "[PosGs1OverrideAiCode]", "[PosGs1OverrideMinLen]", "[PosGs1OverrideMaxLen]", "[PosGs1OverrideEnabled]"}
#End Region

#Region "Properties"

    Public Property PosGs1OverrideID As Guid
        Get
            Return m_gPosGs1OverrideID
        End Get
        Set(value As Guid)
            If Object.Equals(m_gPosGs1OverrideID, value) Then Return
            m_gPosGs1OverrideID = value
            RaisePropertyChanged("PosGs1OverrideID")
        End Set
    End Property

    Public Property PosGs1OverrideAiCode As String
        Get
            Return m_strPosGs1OverrideAiCode
        End Get
        Set(value As String)
            If Object.Equals(m_strPosGs1OverrideAiCode, value) Then Return
            m_strPosGs1OverrideAiCode = value
            m_blnIsDirty = True
            RaisePropertyChanged("PosGs1OverrideAiCode")
        End Set
    End Property

    Public Property PosGs1OverrideMinLen As Integer
        Get
            Return m_intPosGs1OverrideMinLen
        End Get
        Set(value As Integer)
            If Object.Equals(m_intPosGs1OverrideMinLen, value) Then Return
            m_intPosGs1OverrideMinLen = value
            m_blnIsDirty = True
            RaisePropertyChanged("PosGs1OverrideMinLen")
        End Set
    End Property

    Public Property PosGs1OverrideMaxLen As Nullable(Of Integer)
        Get
            Return m_intPosGs1OverrideMaxLen
        End Get
        Set(value As Nullable(Of Integer))
            If Object.Equals(m_intPosGs1OverrideMaxLen, value) Then Return
            m_intPosGs1OverrideMaxLen = value
            m_blnIsDirty = True
            RaisePropertyChanged("PosGs1OverrideMaxLen")
        End Set
    End Property

    Public Property PosGs1OverrideEnabled As Boolean
        Get
            Return m_blnPosGs1OverrideEnabled
        End Get
        Set(value As Boolean)
            If Object.Equals(m_blnPosGs1OverrideEnabled, value) Then Return
            m_blnPosGs1OverrideEnabled = value
            m_blnIsDirty = True
            RaisePropertyChanged("PosGs1OverrideEnabled")
        End Set
    End Property
#End Region

#Region "Constructors"

    Public Sub New()
        m_gPosGs1OverrideID = Guid.NewGuid()
        m_blnIsNew = True
    End Sub

    ''' <summary>
    ''' Reads by position, in the order of EscapedSelectFields.
    ''' </summary>
    Protected Sub New(drReader As SqlDataReader)
        m_gPosGs1OverrideID = CType(drReader(0), Guid)
        m_strPosGs1OverrideAiCode = If(drReader.IsDBNull(1), Nothing, CType(drReader(1), String))
        m_intPosGs1OverrideMinLen = CType(drReader(2), Integer)
        m_intPosGs1OverrideMaxLen = If(drReader.IsDBNull(3), New Nullable(Of Integer), CType(drReader(3), Integer))
        m_blnPosGs1OverrideEnabled = CType(drReader(4), Boolean)
    End Sub

    ''' <summary>
    ''' A column whose ordinal is -1 is skipped and keeps its default.
    ''' </summary>
    Public Sub New(drReader As SqlDataReader, oOrdinals As Ordinals)
        If oOrdinals.FieldPosGs1OverrideID > -1 Then m_gPosGs1OverrideID = CType(drReader(oOrdinals.FieldPosGs1OverrideID), Guid)
        If oOrdinals.FieldPosGs1OverrideAiCode > -1 Then m_strPosGs1OverrideAiCode = If(drReader.IsDBNull(oOrdinals.FieldPosGs1OverrideAiCode), Nothing, CType(drReader(oOrdinals.FieldPosGs1OverrideAiCode), String))
        If oOrdinals.FieldPosGs1OverrideMinLen > -1 Then m_intPosGs1OverrideMinLen = CType(drReader(oOrdinals.FieldPosGs1OverrideMinLen), Integer)
        If oOrdinals.FieldPosGs1OverrideMaxLen > -1 Then m_intPosGs1OverrideMaxLen = If(drReader.IsDBNull(oOrdinals.FieldPosGs1OverrideMaxLen), New Nullable(Of Integer), CType(drReader(oOrdinals.FieldPosGs1OverrideMaxLen), Integer))
        If oOrdinals.FieldPosGs1OverrideEnabled > -1 Then m_blnPosGs1OverrideEnabled = CType(drReader(oOrdinals.FieldPosGs1OverrideEnabled), Boolean)
    End Sub
#End Region

#Region "Helper Classes"

    Public NotInheritable Class Ordinals
        Public FieldPosGs1OverrideID As Integer
        Public FieldPosGs1OverrideAiCode As Integer
        Public FieldPosGs1OverrideMinLen As Integer
        Public FieldPosGs1OverrideMaxLen As Integer
        Public FieldPosGs1OverrideEnabled As Integer

        Public Sub New(drReader As SqlDataReader, Optional strFieldPrefix As String = Nothing)
            Dim lstFields As New List(Of String)
            For intField As Integer = 0 To drReader.FieldCount - 1
                lstFields.Add(drReader.GetName(intField).ToLower())
            Next
            Me.FieldPosGs1OverrideID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "PosGs1OverrideID").ToLower())
            Me.FieldPosGs1OverrideAiCode = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "PosGs1OverrideAiCode").ToLower())
            Me.FieldPosGs1OverrideMinLen = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "PosGs1OverrideMinLen").ToLower())
            Me.FieldPosGs1OverrideMaxLen = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "PosGs1OverrideMaxLen").ToLower())
            Me.FieldPosGs1OverrideEnabled = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "PosGs1OverrideEnabled").ToLower())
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
        scCommand.Parameters(0).Value = m_gPosGs1OverrideID
        scCommand.Parameters(1).Value = If(m_strPosGs1OverrideAiCode, DBNull.Value)
        scCommand.Parameters(2).Value = m_intPosGs1OverrideMinLen
        scCommand.Parameters(3).Value = If(m_intPosGs1OverrideMaxLen.HasValue, CType(m_intPosGs1OverrideMaxLen.Value, Object), DBNull.Value)
        scCommand.Parameters(4).Value = m_blnPosGs1OverrideEnabled
    End Sub

    Protected Sub SetParamsUpdate(scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_gPosGs1OverrideID
        scCommand.Parameters(1).Value = If(m_strPosGs1OverrideAiCode, DBNull.Value)
        scCommand.Parameters(2).Value = m_intPosGs1OverrideMinLen
        scCommand.Parameters(3).Value = If(m_intPosGs1OverrideMaxLen.HasValue, CType(m_intPosGs1OverrideMaxLen.Value, Object), DBNull.Value)
        scCommand.Parameters(4).Value = m_blnPosGs1OverrideEnabled
    End Sub

    Protected Sub SetRowMerge(drRow As DataRow)
        drRow(0) = m_gPosGs1OverrideID
        drRow(1) = If(m_strPosGs1OverrideAiCode, DBNull.Value)
        drRow(2) = m_intPosGs1OverrideMinLen
        drRow(3) = If(m_intPosGs1OverrideMaxLen.HasValue, CType(m_intPosGs1OverrideMaxLen.Value, Object), DBNull.Value)
        drRow(4) = m_blnPosGs1OverrideEnabled
        drRow(5) = m_blnIsDirty
    End Sub
#End Region

#Region "Loaders"

    Public Shared Function LoadAll(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsPosGs1Override)
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    Public Shared Function LoadByID(gPosGs1OverrideID As Guid, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As DbPcsPosGs1Override
        Using scCommand As SqlCommand = CreateSelect(New String() {"[PosGs1OverrideID] = @PosGs1OverrideID"}, New SqlParameter() {CreateParam("@PosGs1OverrideID", SqlDbType.UniqueIdentifier, gPosGs1OverrideID)}, Nothing, scConnection, stTransaction)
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
    Public Shared Function Save(lstRecords As List(Of DbPcsPosGs1Override), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Changes
        Dim llstRecords As New LinkedList(Of DbPcsPosGs1Override)
        For Each oRecord As DbPcsPosGs1Override In lstRecords
            If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then llstRecords.AddLast(oRecord)
        Next
        Return BulkMerge(llstRecords.ToArray(), True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Creates #Source, uploads the records, merges them, then drops #Source. Inside a caller's
    ''' transaction the drop is skipped after a failure, which the rollback undoes.
    ''' </summary>
    Protected Shared Function BulkMerge(atRecords As DbPcsPosGs1Override(), blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As Changes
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

        For Each oRecord As DbPcsPosGs1Override In atRecords
            oRecord.m_blnIsNew = False
            oRecord.m_blnIsDirty = False
        Next
        Return oChanges
    End Function

    Protected Shared Function ProcessMerge(atRecords As DbPcsPosGs1Override(), scMerge As SqlCommand) As Changes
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

    Protected Shared Sub UploadMergeRecordsToTemp(atRecords As DbPcsPosGs1Override(), scConnection As SqlConnection, stTransaction As SqlTransaction)
        Using dt As DataTable = CreateBulkMergeTable()
            Dim drRow As DataRow
            For Each oRecord As DbPcsPosGs1Override In atRecords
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
        Const strSQL As String = "CREATE TABLE [#Source] ([PosGs1OverrideID] UNIQUEIDENTIFIER, [PosGs1OverrideAiCode] NVARCHAR(MAX), [PosGs1OverrideMinLen] INT, [PosGs1OverrideMaxLen] INT, [PosGs1OverrideEnabled] BIT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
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
        Dim dt As New DataTable("PosGs1Overrides")
        dt.Columns.Add("PosGs1OverrideID", GetType(Guid))
        dt.Columns.Add("PosGs1OverrideAiCode", GetType(String))
        dt.Columns.Add("PosGs1OverrideMinLen", GetType(Integer))
        dt.Columns.Add("PosGs1OverrideMaxLen", GetType(Integer))
        dt.Columns.Add("PosGs1OverrideEnabled", GetType(Boolean))
        dt.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        Return dt
    End Function
#End Region

#Region "Data access helper functions"

    Protected Shared Function LoadFromCommand(scCommand As SqlCommand) As DbPcsPosGs1Override
        Dim oRecord As DbPcsPosGs1Override = Nothing
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                If drReader.Read() Then oRecord = New DbPcsPosGs1Override(drReader)
            Finally
                drReader.Close()
            End Try
        End Using
        Return oRecord
    End Function

    Protected Shared Function LoadFromCommandList(scCommand As SqlCommand) As List(Of DbPcsPosGs1Override)
        Dim lstRecords As New List(Of DbPcsPosGs1Override)
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                While drReader.Read()
                    lstRecords.Add(New DbPcsPosGs1Override(drReader))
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
        strSQL &= String.Join(", ", EscapedSelectFields) & vbCrLf & "FROM [PosGs1Overrides]"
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
        Const strSQL As String = "INSERT INTO [PosGs1Overrides] ([PosGs1OverrideID], [PosGs1OverrideAiCode], [PosGs1OverrideMinLen], [PosGs1OverrideMaxLen], [PosGs1OverrideEnabled])" & vbCrLf & "VALUES (@PosGs1OverrideID, @PosGs1OverrideAiCode, @PosGs1OverrideMinLen, @PosGs1OverrideMaxLen, @PosGs1OverrideEnabled)"
        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@PosGs1OverrideID", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@PosGs1OverrideAiCode", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@PosGs1OverrideMinLen", SqlDbType.Int)
        scCommand.Parameters.Add("@PosGs1OverrideMaxLen", SqlDbType.Int)
        scCommand.Parameters.Add("@PosGs1OverrideEnabled", SqlDbType.Bit)
        Return scCommand
    End Function

    Protected Shared Function CreateUpdate(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Const strSQL As String = "UPDATE [PosGs1Overrides]" & vbCrLf & "SET [PosGs1OverrideAiCode] = @PosGs1OverrideAiCode, [PosGs1OverrideMinLen] = @PosGs1OverrideMinLen, [PosGs1OverrideMaxLen] = @PosGs1OverrideMaxLen, [PosGs1OverrideEnabled] = @PosGs1OverrideEnabled" & vbCrLf & "WHERE ([PosGs1OverrideID] = @PosGs1OverrideID)"
        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@PosGs1OverrideID", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@PosGs1OverrideAiCode", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@PosGs1OverrideMinLen", SqlDbType.Int)
        scCommand.Parameters.Add("@PosGs1OverrideMaxLen", SqlDbType.Int)
        scCommand.Parameters.Add("@PosGs1OverrideEnabled", SqlDbType.Bit)
        Return scCommand
    End Function

    ''' <summary>
    ''' Rows pair on the key. A matched row is updated only when its __MODIFIED__ flag is set, and
    ''' with delete on, every row missing from #Source is removed.
    ''' </summary>
    Protected Shared Function CreateBulkMerge(blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbCrLf
        strSQL &= "MERGE INTO [PosGs1Overrides] AS d" & vbCrLf & "USING [#Source] AS s" & vbCrLf & "ON (d.[PosGs1OverrideID] = s.[PosGs1OverrideID])" & vbCrLf
        If blnInsert Then
            strSQL &= "WHEN NOT MATCHED BY TARGET" & vbCrLf & "    THEN INSERT ([PosGs1OverrideID], [PosGs1OverrideAiCode], [PosGs1OverrideMinLen], [PosGs1OverrideMaxLen], [PosGs1OverrideEnabled])" & vbCrLf & "    VALUES (s.[PosGs1OverrideID], s.[PosGs1OverrideAiCode], s.[PosGs1OverrideMinLen], s.[PosGs1OverrideMaxLen], s.[PosGs1OverrideEnabled])" & vbCrLf
        End If
        If blnDelete Then
            strSQL &= "WHEN NOT MATCHED BY SOURCE" & vbCrLf & "    THEN DELETE" & vbCrLf
        End If
        If blnUpdate Then
            strSQL &= "WHEN MATCHED AND [" & BULK_MERGE_MODIFIED_FLAG_FIELD & "] = 1" & vbCrLf & "    THEN UPDATE SET d.[PosGs1OverrideAiCode] = s.[PosGs1OverrideAiCode], d.[PosGs1OverrideMinLen] = s.[PosGs1OverrideMinLen], d.[PosGs1OverrideMaxLen] = s.[PosGs1OverrideMaxLen], d.[PosGs1OverrideEnabled] = s.[PosGs1OverrideEnabled]" & vbCrLf
        End If
        strSQL &= "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbCrLf
        strSQL &= "SELECT * FROM @Output"
        Return New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
    End Function
#End Region

End Class
