Imports System.Data.SqlClient
Imports System.ComponentModel

''' <summary>
''' One row of [EmailQueueAttachments]. New objects are new, loaded ones are clean, and every setter but the
''' key's marks the record dirty. The shared Save moves a list through the temp table #Source.
''' </summary>
Public Class DbPcsEmailQueueAttachment
    Implements INotifyPropertyChanged

    Public Const SQLTIMEOUT As Integer = 30
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

#Region "Fields"
    Private m_gEmailQueueAttachmentID As Guid
    Private m_gEmailQueueID As Guid
    Private m_strEmailQueueAttachmentContentID As String
    Private m_strEmailQueueAttachmentFileName As String
    Private m_strEmailQueueAttachmentMimeType As String
    Private m_bytEmailQueueAttachmentContent As Byte()

    Private m_blnIsNew As Boolean
    Private m_blnIsDirty As Boolean

    Public Shared ReadOnly EscapedSelectFields As String() = New String() {"[EmailQueueAttachmentID]", "[EmailQueueID]", "[EmailQueueAttachmentContentID]", "[EmailQueueAttachmentFileName]", "[EmailQueueAttachmentMimeType]", "[EmailQueueAttachmentContent]"}
#End Region

#Region "Properties"

    Public Property EmailQueueAttachmentID As Guid
        Get
            Return m_gEmailQueueAttachmentID
        End Get
        Set(value As Guid)
            If Object.Equals(m_gEmailQueueAttachmentID, value) Then Return
            m_gEmailQueueAttachmentID = value
            RaisePropertyChanged("EmailQueueAttachmentID")
        End Set
    End Property

    Public Property EmailQueueID As Guid
        Get
            Return m_gEmailQueueID
        End Get
        Set(value As Guid)
            If Object.Equals(m_gEmailQueueID, value) Then Return
            m_gEmailQueueID = value
            m_blnIsDirty = True
            RaisePropertyChanged("EmailQueueID")
        End Set
    End Property

    Public Property EmailQueueAttachmentContentID As String
        Get
            Return m_strEmailQueueAttachmentContentID
        End Get
        Set(value As String)
            If Object.Equals(m_strEmailQueueAttachmentContentID, value) Then Return
            m_strEmailQueueAttachmentContentID = value
            m_blnIsDirty = True
            RaisePropertyChanged("EmailQueueAttachmentContentID")
        End Set
    End Property

    Public Property EmailQueueAttachmentFileName As String
        Get
            Return m_strEmailQueueAttachmentFileName
        End Get
        Set(value As String)
            If Object.Equals(m_strEmailQueueAttachmentFileName, value) Then Return
            m_strEmailQueueAttachmentFileName = value
            m_blnIsDirty = True
            RaisePropertyChanged("EmailQueueAttachmentFileName")
        End Set
    End Property

    Public Property EmailQueueAttachmentMimeType As String
        Get
            Return m_strEmailQueueAttachmentMimeType
        End Get
        Set(value As String)
            If Object.Equals(m_strEmailQueueAttachmentMimeType, value) Then Return
            m_strEmailQueueAttachmentMimeType = value
            m_blnIsDirty = True
            RaisePropertyChanged("EmailQueueAttachmentMimeType")
        End Set
    End Property

    Public Property EmailQueueAttachmentContent As Byte()
        Get
            Return m_bytEmailQueueAttachmentContent
        End Get
        Set(value As Byte())
            If Object.ReferenceEquals(m_bytEmailQueueAttachmentContent, value) Then Return
            m_bytEmailQueueAttachmentContent = value
            m_blnIsDirty = True
            RaisePropertyChanged("EmailQueueAttachmentContent")
        End Set
    End Property
#End Region

#Region "Constructors"

    Public Sub New()
        m_gEmailQueueAttachmentID = Guid.NewGuid()
        m_blnIsNew = True
    End Sub

    ''' <summary>
    ''' Reads by position, in the order of EscapedSelectFields.
    ''' </summary>
    Protected Sub New(drReader As SqlDataReader)
        m_gEmailQueueAttachmentID = CType(drReader(0), Guid)
        m_gEmailQueueID = CType(drReader(1), Guid)
        m_strEmailQueueAttachmentContentID = If(drReader.IsDBNull(2), Nothing, CType(drReader(2), String))
        m_strEmailQueueAttachmentFileName = If(drReader.IsDBNull(3), Nothing, CType(drReader(3), String))
        m_strEmailQueueAttachmentMimeType = If(drReader.IsDBNull(4), Nothing, CType(drReader(4), String))
        m_bytEmailQueueAttachmentContent = If(drReader.IsDBNull(5), Nothing, CType(drReader(5), Byte()))
    End Sub

    ''' <summary>
    ''' A column whose ordinal is -1 is skipped and keeps its default.
    ''' </summary>
    Public Sub New(drReader As SqlDataReader, oOrdinals As Ordinals)
        If oOrdinals.FieldEmailQueueAttachmentID > -1 Then m_gEmailQueueAttachmentID = CType(drReader(oOrdinals.FieldEmailQueueAttachmentID), Guid)
        If oOrdinals.FieldEmailQueueID > -1 Then m_gEmailQueueID = CType(drReader(oOrdinals.FieldEmailQueueID), Guid)
        If oOrdinals.FieldEmailQueueAttachmentContentID > -1 Then m_strEmailQueueAttachmentContentID = If(drReader.IsDBNull(oOrdinals.FieldEmailQueueAttachmentContentID), Nothing, CType(drReader(oOrdinals.FieldEmailQueueAttachmentContentID), String))
        If oOrdinals.FieldEmailQueueAttachmentFileName > -1 Then m_strEmailQueueAttachmentFileName = If(drReader.IsDBNull(oOrdinals.FieldEmailQueueAttachmentFileName), Nothing, CType(drReader(oOrdinals.FieldEmailQueueAttachmentFileName), String))
        If oOrdinals.FieldEmailQueueAttachmentMimeType > -1 Then m_strEmailQueueAttachmentMimeType = If(drReader.IsDBNull(oOrdinals.FieldEmailQueueAttachmentMimeType), Nothing, CType(drReader(oOrdinals.FieldEmailQueueAttachmentMimeType), String))
        If oOrdinals.FieldEmailQueueAttachmentContent > -1 Then m_bytEmailQueueAttachmentContent = If(drReader.IsDBNull(oOrdinals.FieldEmailQueueAttachmentContent), Nothing, CType(drReader(oOrdinals.FieldEmailQueueAttachmentContent), Byte()))
    End Sub
#End Region

#Region "Helper Classes"

    Public NotInheritable Class Ordinals
        Public FieldEmailQueueAttachmentID As Integer
        Public FieldEmailQueueID As Integer
        Public FieldEmailQueueAttachmentContentID As Integer
        Public FieldEmailQueueAttachmentFileName As Integer
        Public FieldEmailQueueAttachmentMimeType As Integer
        Public FieldEmailQueueAttachmentContent As Integer

        Public Sub New(drReader As SqlDataReader, Optional strFieldPrefix As String = Nothing)
            Dim lstFields As New List(Of String)
            For intField As Integer = 0 To drReader.FieldCount - 1
                lstFields.Add(drReader.GetName(intField).ToLower())
            Next
            Me.FieldEmailQueueAttachmentID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "EmailQueueAttachmentID").ToLower())
            Me.FieldEmailQueueID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "EmailQueueID").ToLower())
            Me.FieldEmailQueueAttachmentContentID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "EmailQueueAttachmentContentID").ToLower())
            Me.FieldEmailQueueAttachmentFileName = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "EmailQueueAttachmentFileName").ToLower())
            Me.FieldEmailQueueAttachmentMimeType = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "EmailQueueAttachmentMimeType").ToLower())
            Me.FieldEmailQueueAttachmentContent = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "EmailQueueAttachmentContent").ToLower())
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
        scCommand.Parameters(0).Value = m_gEmailQueueAttachmentID
        scCommand.Parameters(1).Value = m_gEmailQueueID
        scCommand.Parameters(2).Value = If(m_strEmailQueueAttachmentContentID, DBNull.Value)
        scCommand.Parameters(3).Value = If(m_strEmailQueueAttachmentFileName, DBNull.Value)
        scCommand.Parameters(4).Value = If(m_strEmailQueueAttachmentMimeType, DBNull.Value)
        scCommand.Parameters(5).Value = If(m_bytEmailQueueAttachmentContent, CType(DBNull.Value, Object))
    End Sub

    Protected Sub SetParamsUpdate(scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_gEmailQueueAttachmentID
        scCommand.Parameters(1).Value = m_gEmailQueueID
        scCommand.Parameters(2).Value = If(m_strEmailQueueAttachmentContentID, DBNull.Value)
        scCommand.Parameters(3).Value = If(m_strEmailQueueAttachmentFileName, DBNull.Value)
        scCommand.Parameters(4).Value = If(m_strEmailQueueAttachmentMimeType, DBNull.Value)
        scCommand.Parameters(5).Value = If(m_bytEmailQueueAttachmentContent, CType(DBNull.Value, Object))
    End Sub

    Protected Sub SetRowMerge(drRow As DataRow)
        drRow(0) = m_gEmailQueueAttachmentID
        drRow(1) = m_gEmailQueueID
        drRow(2) = If(m_strEmailQueueAttachmentContentID, DBNull.Value)
        drRow(3) = If(m_strEmailQueueAttachmentFileName, DBNull.Value)
        drRow(4) = If(m_strEmailQueueAttachmentMimeType, DBNull.Value)
        drRow(5) = If(m_bytEmailQueueAttachmentContent, CType(DBNull.Value, Object))
        drRow(6) = m_blnIsDirty
    End Sub
#End Region

#Region "Loaders"

    Public Shared Function LoadAll(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsEmailQueueAttachment)
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    Public Shared Function LoadByID(gEmailQueueAttachmentID As Guid, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As DbPcsEmailQueueAttachment
        Using scCommand As SqlCommand = CreateSelect(New String() {"[EmailQueueAttachmentID] = @EmailQueueAttachmentID"}, New SqlParameter() {CreateParam("@EmailQueueAttachmentID", SqlDbType.UniqueIdentifier, gEmailQueueAttachmentID)}, Nothing, scConnection, stTransaction)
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
    Public Shared Function Save(lstRecords As List(Of DbPcsEmailQueueAttachment), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Changes
        Dim llstRecords As New LinkedList(Of DbPcsEmailQueueAttachment)
        For Each oRecord As DbPcsEmailQueueAttachment In lstRecords
            If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then llstRecords.AddLast(oRecord)
        Next
        Return BulkMerge(llstRecords.ToArray(), True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Creates #Source, uploads the records, merges them, then drops #Source. Inside a caller's
    ''' transaction the drop is skipped after a failure, which the rollback undoes.
    ''' </summary>
    Protected Shared Function BulkMerge(atRecords As DbPcsEmailQueueAttachment(), blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As Changes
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

        For Each oRecord As DbPcsEmailQueueAttachment In atRecords
            oRecord.m_blnIsNew = False
            oRecord.m_blnIsDirty = False
        Next
        Return oChanges
    End Function

    Protected Shared Function ProcessMerge(atRecords As DbPcsEmailQueueAttachment(), scMerge As SqlCommand) As Changes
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

    Protected Shared Sub UploadMergeRecordsToTemp(atRecords As DbPcsEmailQueueAttachment(), scConnection As SqlConnection, stTransaction As SqlTransaction)
        Using dt As DataTable = CreateBulkMergeTable()
            Dim drRow As DataRow
            For Each oRecord As DbPcsEmailQueueAttachment In atRecords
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
        Const strSQL As String = "CREATE TABLE [#Source] ([EmailQueueAttachmentID] UNIQUEIDENTIFIER, [EmailQueueID] UNIQUEIDENTIFIER, [EmailQueueAttachmentContentID] NVARCHAR(MAX), [EmailQueueAttachmentFileName] NVARCHAR(MAX), [EmailQueueAttachmentMimeType] NVARCHAR(MAX), [EmailQueueAttachmentContent] VARBINARY(MAX), [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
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
        Dim dt As New DataTable("EmailQueueAttachments")
        dt.Columns.Add("EmailQueueAttachmentID", GetType(Guid))
        dt.Columns.Add("EmailQueueID", GetType(Guid))
        dt.Columns.Add("EmailQueueAttachmentContentID", GetType(String))
        dt.Columns.Add("EmailQueueAttachmentFileName", GetType(String))
        dt.Columns.Add("EmailQueueAttachmentMimeType", GetType(String))
        dt.Columns.Add("EmailQueueAttachmentContent", GetType(Byte()))
        dt.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        Return dt
    End Function
#End Region

#Region "Data access helper functions"

    Protected Shared Function LoadFromCommand(scCommand As SqlCommand) As DbPcsEmailQueueAttachment
        Dim oRecord As DbPcsEmailQueueAttachment = Nothing
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                If drReader.Read() Then oRecord = New DbPcsEmailQueueAttachment(drReader)
            Finally
                drReader.Close()
            End Try
        End Using
        Return oRecord
    End Function

    Protected Shared Function LoadFromCommandList(scCommand As SqlCommand) As List(Of DbPcsEmailQueueAttachment)
        Dim lstRecords As New List(Of DbPcsEmailQueueAttachment)
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                While drReader.Read()
                    lstRecords.Add(New DbPcsEmailQueueAttachment(drReader))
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
        strSQL &= String.Join(", ", EscapedSelectFields) & vbCrLf & "FROM [EmailQueueAttachments]"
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
        Const strSQL As String = "INSERT INTO [EmailQueueAttachments] ([EmailQueueAttachmentID], [EmailQueueID], [EmailQueueAttachmentContentID], [EmailQueueAttachmentFileName], [EmailQueueAttachmentMimeType], [EmailQueueAttachmentContent])" & vbCrLf & "VALUES (@EmailQueueAttachmentID, @EmailQueueID, @EmailQueueAttachmentContentID, @EmailQueueAttachmentFileName, @EmailQueueAttachmentMimeType, @EmailQueueAttachmentContent)"
        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@EmailQueueAttachmentID", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@EmailQueueID", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@EmailQueueAttachmentContentID", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@EmailQueueAttachmentFileName", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@EmailQueueAttachmentMimeType", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@EmailQueueAttachmentContent", SqlDbType.VarBinary)
        Return scCommand
    End Function

    Protected Shared Function CreateUpdate(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Const strSQL As String = "UPDATE [EmailQueueAttachments]" & vbCrLf & "SET [EmailQueueID] = @EmailQueueID, [EmailQueueAttachmentContentID] = @EmailQueueAttachmentContentID, [EmailQueueAttachmentFileName] = @EmailQueueAttachmentFileName, [EmailQueueAttachmentMimeType] = @EmailQueueAttachmentMimeType, [EmailQueueAttachmentContent] = @EmailQueueAttachmentContent" & vbCrLf & "WHERE ([EmailQueueAttachmentID] = @EmailQueueAttachmentID)"
        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@EmailQueueAttachmentID", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@EmailQueueID", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@EmailQueueAttachmentContentID", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@EmailQueueAttachmentFileName", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@EmailQueueAttachmentMimeType", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@EmailQueueAttachmentContent", SqlDbType.VarBinary)
        Return scCommand
    End Function

    ''' <summary>
    ''' Rows pair on the key. A matched row is updated only when its __MODIFIED__ flag is set, and
    ''' with delete on, every row missing from #Source is removed.
    ''' </summary>
    Protected Shared Function CreateBulkMerge(blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbCrLf
        strSQL &= "MERGE INTO [EmailQueueAttachments] AS d" & vbCrLf & "USING [#Source] AS s" & vbCrLf & "ON (d.[EmailQueueAttachmentID] = s.[EmailQueueAttachmentID])" & vbCrLf
        If blnInsert Then
            strSQL &= "WHEN NOT MATCHED BY TARGET" & vbCrLf & "    THEN INSERT ([EmailQueueAttachmentID], [EmailQueueID], [EmailQueueAttachmentContentID], [EmailQueueAttachmentFileName], [EmailQueueAttachmentMimeType], [EmailQueueAttachmentContent])" & vbCrLf & "    VALUES (s.[EmailQueueAttachmentID], s.[EmailQueueID], s.[EmailQueueAttachmentContentID], s.[EmailQueueAttachmentFileName], s.[EmailQueueAttachmentMimeType], s.[EmailQueueAttachmentContent])" & vbCrLf
        End If
        If blnDelete Then
            strSQL &= "WHEN NOT MATCHED BY SOURCE" & vbCrLf & "    THEN DELETE" & vbCrLf
        End If
        If blnUpdate Then
            strSQL &= "WHEN MATCHED AND [" & BULK_MERGE_MODIFIED_FLAG_FIELD & "] = 1" & vbCrLf & "    THEN UPDATE SET d.[EmailQueueID] = s.[EmailQueueID], d.[EmailQueueAttachmentContentID] = s.[EmailQueueAttachmentContentID], d.[EmailQueueAttachmentFileName] = s.[EmailQueueAttachmentFileName], d.[EmailQueueAttachmentMimeType] = s.[EmailQueueAttachmentMimeType], d.[EmailQueueAttachmentContent] = s.[EmailQueueAttachmentContent]" & vbCrLf
        End If
        strSQL &= "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbCrLf
        strSQL &= "SELECT * FROM @Output"
        Return New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
    End Function
#End Region

End Class
