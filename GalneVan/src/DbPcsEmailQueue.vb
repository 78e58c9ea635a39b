Imports System.Data.SqlClient
Imports System.ComponentModel

''' <summary>
''' One row of [EmailQueue]. New objects are new, loaded ones are clean, and every setter but the
''' key's marks the record dirty. The shared Save moves a list through the temp table #Source.
''' </summary>
Public Class DbPcsEmailQueue
    Implements INotifyPropertyChanged

    Public Const SQLTIMEOUT As Integer = 30
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

#Region "Fields"
    Private m_gEmailQueueID As Guid
    Private m_strEmailQueueFrom As String
    Private m_strEmailQueueTo As String
    Private m_strEmailQueueSubject As String
    Private m_strEmailQueueBody As String
    Private m_dtEmailQueueSubmitedUtc As Date
    Private m_blnEmailQueueReadyToSend As Boolean
    Private m_intEmailQueueSendTries As Integer

    Private m_blnIsNew As Boolean
    Private m_blnIsDirty As Boolean

    Public Shared ReadOnly EscapedSelectFields As String() = New String() {"[EmailQueueID]", "[EmailQueueFrom]", "[EmailQueueTo]", "[EmailQueueSubject]", "[EmailQueueBody]", "[EmailQueueSubmitedUtc]", "[EmailQueueReadyToSend]", "[EmailQueueSendTries]"}
#End Region

#Region "Properties"

    Public Property EmailQueueID As Guid
        Get
            Return m_gEmailQueueID
        End Get
        Set(value As Guid)
            If Object.Equals(m_gEmailQueueID, value) Then Return
            m_gEmailQueueID = value
            RaisePropertyChanged("EmailQueueID")
        End Set
    End Property

    Public Property EmailQueueFrom As String
        Get
            Return m_strEmailQueueFrom
        End Get
        Set(value As String)
            If Object.Equals(m_strEmailQueueFrom, value) Then Return
            m_strEmailQueueFrom = value
            m_blnIsDirty = True
            RaisePropertyChanged("EmailQueueFrom")
        End Set
    End Property

    Public Property EmailQueueTo As String
        Get
            Return m_strEmailQueueTo
        End Get
        Set(value As String)
            If Object.Equals(m_strEmailQueueTo, value) Then Return
            m_strEmailQueueTo = value
            m_blnIsDirty = True
            RaisePropertyChanged("EmailQueueTo")
        End Set
    End Property

    Public Property EmailQueueSubject As String
        Get
            Return m_strEmailQueueSubject
        End Get
        Set(value As String)
            If Object.Equals(m_strEmailQueueSubject, value) Then Return
            m_strEmailQueueSubject = value
            m_blnIsDirty = True
            RaisePropertyChanged("EmailQueueSubject")
        End Set
    End Property

    Public Property EmailQueueBody As String
        Get
            Return m_strEmailQueueBody
        End Get
        Set(value As String)
            If Object.Equals(m_strEmailQueueBody, value) Then Return
            m_strEmailQueueBody = value
            m_blnIsDirty = True
            RaisePropertyChanged("EmailQueueBody")
        End Set
    End Property

    Public Property EmailQueueSubmitedUtc As Date
        Get
            Return m_dtEmailQueueSubmitedUtc
        End Get
        Set(value As Date)
            If Object.Equals(m_dtEmailQueueSubmitedUtc, value) Then Return
            m_dtEmailQueueSubmitedUtc = value
            m_blnIsDirty = True
            RaisePropertyChanged("EmailQueueSubmitedUtc")
        End Set
    End Property

    Public Property EmailQueueReadyToSend As Boolean
        Get
            Return m_blnEmailQueueReadyToSend
        End Get
        Set(value As Boolean)
            If Object.Equals(m_blnEmailQueueReadyToSend, value) Then Return
            m_blnEmailQueueReadyToSend = value
            m_blnIsDirty = True
            RaisePropertyChanged("EmailQueueReadyToSend")
        End Set
    End Property

    Public Property EmailQueueSendTries As Integer
        Get
            Return m_intEmailQueueSendTries
        End Get
        Set(value As Integer)
            If Object.Equals(m_intEmailQueueSendTries, value) Then Return
            m_intEmailQueueSendTries = value
            m_blnIsDirty = True
            RaisePropertyChanged("EmailQueueSendTries")
        End Set
    End Property
#End Region

#Region "Constructors"

    Public Sub New()
        m_gEmailQueueID = Guid.NewGuid()
        m_blnIsNew = True
    End Sub

    ''' <summary>
    ''' Reads by position, in the order of EscapedSelectFields.
    ''' </summary>
    Protected Sub New(drReader As SqlDataReader)
        m_gEmailQueueID = CType(drReader(0), Guid)
        m_strEmailQueueFrom = If(drReader.IsDBNull(1), Nothing, CType(drReader(1), String))
        m_strEmailQueueTo = If(drReader.IsDBNull(2), Nothing, CType(drReader(2), String))
        m_strEmailQueueSubject = If(drReader.IsDBNull(3), Nothing, CType(drReader(3), String))
        m_strEmailQueueBody = If(drReader.IsDBNull(4), Nothing, CType(drReader(4), String))
        m_dtEmailQueueSubmitedUtc = CType(drReader(5), Date)
        m_blnEmailQueueReadyToSend = CType(drReader(6), Boolean)
        m_intEmailQueueSendTries = CType(drReader(7), Integer)
    End Sub

    ''' <summary>
    ''' A column whose ordinal is -1 is skipped and keeps its default.
    ''' </summary>
    Public Sub New(drReader As SqlDataReader, oOrdinals As Ordinals)
        If oOrdinals.FieldEmailQueueID > -1 Then m_gEmailQueueID = CType(drReader(oOrdinals.FieldEmailQueueID), Guid)
        If oOrdinals.FieldEmailQueueFrom > -1 Then m_strEmailQueueFrom = If(drReader.IsDBNull(oOrdinals.FieldEmailQueueFrom), Nothing, CType(drReader(oOrdinals.FieldEmailQueueFrom), String))
        If oOrdinals.FieldEmailQueueTo > -1 Then m_strEmailQueueTo = If(drReader.IsDBNull(oOrdinals.FieldEmailQueueTo), Nothing, CType(drReader(oOrdinals.FieldEmailQueueTo), String))
        If oOrdinals.FieldEmailQueueSubject > -1 Then m_strEmailQueueSubject = If(drReader.IsDBNull(oOrdinals.FieldEmailQueueSubject), Nothing, CType(drReader(oOrdinals.FieldEmailQueueSubject), String))
        If oOrdinals.FieldEmailQueueBody > -1 Then m_strEmailQueueBody = If(drReader.IsDBNull(oOrdinals.FieldEmailQueueBody), Nothing, CType(drReader(oOrdinals.FieldEmailQueueBody), String))
        If oOrdinals.FieldEmailQueueSubmitedUtc > -1 Then m_dtEmailQueueSubmitedUtc = CType(drReader(oOrdinals.FieldEmailQueueSubmitedUtc), Date)
        If oOrdinals.FieldEmailQueueReadyToSend > -1 Then m_blnEmailQueueReadyToSend = CType(drReader(oOrdinals.FieldEmailQueueReadyToSend), Boolean)
        If oOrdinals.FieldEmailQueueSendTries > -1 Then m_intEmailQueueSendTries = CType(drReader(oOrdinals.FieldEmailQueueSendTries), Integer)
    End Sub
#End Region

#Region "Helper Classes"

    Public NotInheritable Class Ordinals
        Public FieldEmailQueueID As Integer
        Public FieldEmailQueueFrom As Integer
        Public FieldEmailQueueTo As Integer
        Public FieldEmailQueueSubject As Integer
        Public FieldEmailQueueBody As Integer
        Public FieldEmailQueueSubmitedUtc As Integer
        Public FieldEmailQueueReadyToSend As Integer
        Public FieldEmailQueueSendTries As Integer

        Public Sub New(drReader As SqlDataReader, Optional strFieldPrefix As String = Nothing)
            Dim lstFields As New List(Of String)
            For intField As Integer = 0 To drReader.FieldCount - 1
                lstFields.Add(drReader.GetName(intField).ToLower())
            Next
            Me.FieldEmailQueueID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "EmailQueueID").ToLower())
            Me.FieldEmailQueueFrom = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "EmailQueueFrom").ToLower())
            Me.FieldEmailQueueTo = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "EmailQueueTo").ToLower())
            Me.FieldEmailQueueSubject = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "EmailQueueSubject").ToLower())
            Me.FieldEmailQueueBody = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "EmailQueueBody").ToLower())
            Me.FieldEmailQueueSubmitedUtc = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "EmailQueueSubmitedUtc").ToLower())
            Me.FieldEmailQueueReadyToSend = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "EmailQueueReadyToSend").ToLower())
            Me.FieldEmailQueueSendTries = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "EmailQueueSendTries").ToLower())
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
        scCommand.Parameters(0).Value = m_gEmailQueueID
        scCommand.Parameters(1).Value = If(m_strEmailQueueFrom, DBNull.Value)
        scCommand.Parameters(2).Value = If(m_strEmailQueueTo, DBNull.Value)
        scCommand.Parameters(3).Value = If(m_strEmailQueueSubject, DBNull.Value)
        scCommand.Parameters(4).Value = If(m_strEmailQueueBody, DBNull.Value)
        scCommand.Parameters(5).Value = m_dtEmailQueueSubmitedUtc
        scCommand.Parameters(6).Value = m_blnEmailQueueReadyToSend
        scCommand.Parameters(7).Value = m_intEmailQueueSendTries
    End Sub

    Protected Sub SetParamsUpdate(scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_gEmailQueueID
        scCommand.Parameters(1).Value = If(m_strEmailQueueFrom, DBNull.Value)
        scCommand.Parameters(2).Value = If(m_strEmailQueueTo, DBNull.Value)
        scCommand.Parameters(3).Value = If(m_strEmailQueueSubject, DBNull.Value)
        scCommand.Parameters(4).Value = If(m_strEmailQueueBody, DBNull.Value)
        scCommand.Parameters(5).Value = m_dtEmailQueueSubmitedUtc
        scCommand.Parameters(6).Value = m_blnEmailQueueReadyToSend
        scCommand.Parameters(7).Value = m_intEmailQueueSendTries
    End Sub

    Protected Sub SetRowMerge(drRow As DataRow)
        drRow(0) = m_gEmailQueueID
        drRow(1) = If(m_strEmailQueueFrom, DBNull.Value)
        drRow(2) = If(m_strEmailQueueTo, DBNull.Value)
        drRow(3) = If(m_strEmailQueueSubject, DBNull.Value)
        drRow(4) = If(m_strEmailQueueBody, DBNull.Value)
        drRow(5) = m_dtEmailQueueSubmitedUtc
        drRow(6) = m_blnEmailQueueReadyToSend
        drRow(7) = m_intEmailQueueSendTries
        drRow(8) = m_blnIsDirty
    End Sub
#End Region

#Region "Loaders"

    Public Shared Function LoadAll(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsEmailQueue)
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    Public Shared Function LoadByID(gEmailQueueID As Guid, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As DbPcsEmailQueue
        Using scCommand As SqlCommand = CreateSelect(New String() {"[EmailQueueID] = @EmailQueueID"}, New SqlParameter() {CreateParam("@EmailQueueID", SqlDbType.UniqueIdentifier, gEmailQueueID)}, Nothing, scConnection, stTransaction)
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
    Public Shared Function Save(lstRecords As List(Of DbPcsEmailQueue), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Changes
        Dim llstRecords As New LinkedList(Of DbPcsEmailQueue)
        For Each oRecord As DbPcsEmailQueue In lstRecords
            If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then llstRecords.AddLast(oRecord)
        Next
        Return BulkMerge(llstRecords.ToArray(), True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Creates #Source, uploads the records, merges them, then drops #Source. Inside a caller's
    ''' transaction the drop is skipped after a failure, which the rollback undoes.
    ''' </summary>
    Protected Shared Function BulkMerge(atRecords As DbPcsEmailQueue(), blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As Changes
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

        For Each oRecord As DbPcsEmailQueue In atRecords
            oRecord.m_blnIsNew = False
            oRecord.m_blnIsDirty = False
        Next
        Return oChanges
    End Function

    Protected Shared Function ProcessMerge(atRecords As DbPcsEmailQueue(), scMerge As SqlCommand) As Changes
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

    Protected Shared Sub UploadMergeRecordsToTemp(atRecords As DbPcsEmailQueue(), scConnection As SqlConnection, stTransaction As SqlTransaction)
        Using dt As DataTable = CreateBulkMergeTable()
            Dim drRow As DataRow
            For Each oRecord As DbPcsEmailQueue In atRecords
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
        Const strSQL As String = "CREATE TABLE [#Source] ([EmailQueueID] UNIQUEIDENTIFIER, [EmailQueueFrom] NVARCHAR(MAX), [EmailQueueTo] NVARCHAR(MAX), [EmailQueueSubject] NVARCHAR(MAX), [EmailQueueBody] NVARCHAR(MAX), [EmailQueueSubmitedUtc] DATETIME2(7), [EmailQueueReadyToSend] BIT, [EmailQueueSendTries] INT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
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
        Dim dt As New DataTable("EmailQueue")
        dt.Columns.Add("EmailQueueID", GetType(Guid))
        dt.Columns.Add("EmailQueueFrom", GetType(String))
        dt.Columns.Add("EmailQueueTo", GetType(String))
        dt.Columns.Add("EmailQueueSubject", GetType(String))
        dt.Columns.Add("EmailQueueBody", GetType(String))
        dt.Columns.Add("EmailQueueSubmitedUtc", GetType(Date))
        dt.Columns.Add("EmailQueueReadyToSend", GetType(Boolean))
        dt.Columns.Add("EmailQueueSendTries", GetType(Integer))
        dt.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        Return dt
    End Function
#End Region

#Region "Data access helper functions"

    Protected Shared Function LoadFromCommand(scCommand As SqlCommand) As DbPcsEmailQueue
        Dim oRecord As DbPcsEmailQueue = Nothing
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                If drReader.Read() Then oRecord = New DbPcsEmailQueue(drReader)
            Finally
                drReader.Close()
            End Try
        End Using
        Return oRecord
    End Function

    Protected Shared Function LoadFromCommandList(scCommand As SqlCommand) As List(Of DbPcsEmailQueue)
        Dim lstRecords As New List(Of DbPcsEmailQueue)
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                While drReader.Read()
                    lstRecords.Add(New DbPcsEmailQueue(drReader))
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
        strSQL &= String.Join(", ", EscapedSelectFields) & vbCrLf & "FROM [EmailQueue]"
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
        Const strSQL As String = "INSERT INTO [EmailQueue] ([EmailQueueID], [EmailQueueFrom], [EmailQueueTo], [EmailQueueSubject], [EmailQueueBody], [EmailQueueSubmitedUtc], [EmailQueueReadyToSend], [EmailQueueSendTries])" & vbCrLf & "VALUES (@EmailQueueID, @EmailQueueFrom, @EmailQueueTo, @EmailQueueSubject, @EmailQueueBody, @EmailQueueSubmitedUtc, @EmailQueueReadyToSend, @EmailQueueSendTries)"
        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@EmailQueueID", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@EmailQueueFrom", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@EmailQueueTo", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@EmailQueueSubject", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@EmailQueueBody", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@EmailQueueSubmitedUtc", SqlDbType.DateTime2)
        scCommand.Parameters.Add("@EmailQueueReadyToSend", SqlDbType.Bit)
        scCommand.Parameters.Add("@EmailQueueSendTries", SqlDbType.Int)
        Return scCommand
    End Function

    Protected Shared Function CreateUpdate(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Const strSQL As String = "UPDATE [EmailQueue]" & vbCrLf & "SET [EmailQueueFrom] = @EmailQueueFrom, [EmailQueueTo] = @EmailQueueTo, [EmailQueueSubject] = @EmailQueueSubject, [EmailQueueBody] = @EmailQueueBody, [EmailQueueSubmitedUtc] = @EmailQueueSubmitedUtc, [EmailQueueReadyToSend] = @EmailQueueReadyToSend, [EmailQueueSendTries] = @EmailQueueSendTries" & vbCrLf & "WHERE ([EmailQueueID] = @EmailQueueID)"
        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@EmailQueueID", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@EmailQueueFrom", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@EmailQueueTo", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@EmailQueueSubject", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@EmailQueueBody", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@EmailQueueSubmitedUtc", SqlDbType.DateTime2)
        scCommand.Parameters.Add("@EmailQueueReadyToSend", SqlDbType.Bit)
        scCommand.Parameters.Add("@EmailQueueSendTries", SqlDbType.Int)
        Return scCommand
    End Function

    ''' <summary>
    ''' Rows pair on the key. A matched row is updated only when its __MODIFIED__ flag is set, and
    ''' with delete on, every row missing from #Source is removed.
    ''' </summary>
    Protected Shared Function CreateBulkMerge(blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbCrLf
        strSQL &= "MERGE INTO [EmailQueue] AS d" & vbCrLf & "USING [#Source] AS s" & vbCrLf & "ON (d.[EmailQueueID] = s.[EmailQueueID])" & vbCrLf
        If blnInsert Then
            strSQL &= "WHEN NOT MATCHED BY TARGET" & vbCrLf & "    THEN INSERT ([EmailQueueID], [EmailQueueFrom], [EmailQueueTo], [EmailQueueSubject], [EmailQueueBody], [EmailQueueSubmitedUtc], [EmailQueueReadyToSend], [EmailQueueSendTries])" & vbCrLf & "    VALUES (s.[EmailQueueID], s.[EmailQueueFrom], s.[EmailQueueTo], s.[EmailQueueSubject], s.[EmailQueueBody], s.[EmailQueueSubmitedUtc], s.[EmailQueueReadyToSend], s.[EmailQueueSendTries])" & vbCrLf
        End If
        If blnDelete Then
            strSQL &= "WHEN NOT MATCHED BY SOURCE" & vbCrLf & "    THEN DELETE" & vbCrLf
        End If
        If blnUpdate Then
            strSQL &= "WHEN MATCHED AND [" & BULK_MERGE_MODIFIED_FLAG_FIELD & "] = 1" & vbCrLf & "    THEN UPDATE SET d.[EmailQueueFrom] = s.[EmailQueueFrom], d.[EmailQueueTo] = s.[EmailQueueTo], d.[EmailQueueSubject] = s.[EmailQueueSubject], d.[EmailQueueBody] = s.[EmailQueueBody], d.[EmailQueueSubmitedUtc] = s.[EmailQueueSubmitedUtc], d.[EmailQueueReadyToSend] = s.[EmailQueueReadyToSend], d.[EmailQueueSendTries] = s.[EmailQueueSendTries]" & vbCrLf
        End If
        strSQL &= "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbCrLf
        strSQL &= "SELECT * FROM @Output"
        Return New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
    End Function
#End Region

End Class
