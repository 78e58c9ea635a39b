Imports System.Data.SqlClient
Imports System.ComponentModel

''' <summary>
''' One row of [PosMarkdowns]. New objects are new, loaded ones are clean, and every setter but the
''' key's marks the record dirty. The shared Save moves a list through the temp table #Source.
''' </summary>
Public Class DbPcsPosMarkdown
    Implements INotifyPropertyChanged

    Public Const SQLTIMEOUT As Integer = 30
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

#Region "Fields"
    Private m_intPOSMarkdownID As Integer
    Private m_strPOSMarkdownName As String
    Private m_intPOSMarkdownType As Integer
    Private m_decPOSMarkdownAmount As Decimal
    Private m_blnPOSMarkdownEnabled As Boolean

    Private m_blnIsNew As Boolean
    Private m_blnIsDirty As Boolean

    Public Shared ReadOnly EscapedSelectFields As String() = New String() {"[POSMarkdownID]", "[POSMarkdownName]", "[POSMarkdownType]", "[POSMarkdownAmount]", "[POSMarkdownEnabled]"}
#End Region

#Region "Properties"

    Public Property POSMarkdownID As Integer
        Get
            Return m_intPOSMarkdownID
        End Get
        Set(value As Integer)
            If Object.Equals(m_intPOSMarkdownID, value) Then Return
            m_intPOSMarkdownID = value
            RaisePropertyChanged("POSMarkdownID")
        End Set
    End Property

    Public Property POSMarkdownName As String
        Get
            Return m_strPOSMarkdownName
        End Get
        Set(value As String)
            If Object.Equals(m_strPOSMarkdownName, value) Then Return
            m_strPOSMarkdownName = value
            m_blnIsDirty = True
            RaisePropertyChanged("POSMarkdownName")
        End Set
    End Property

    Public Property POSMarkdownType As Integer
        Get
            Return m_intPOSMarkdownType
        End Get
        Set(value As Integer)
            If Object.Equals(m_intPOSMarkdownType, value) Then Return
            m_intPOSMarkdownType = value
            m_blnIsDirty = True
            RaisePropertyChanged("POSMarkdownType")
        End Set
    End Property

    Public Property POSMarkdownAmount As Decimal
        Get
            Return m_decPOSMarkdownAmount
        End Get
        Set(value As Decimal)
            If Object.Equals(m_decPOSMarkdownAmount, value) Then Return
            m_decPOSMarkdownAmount = value
            m_blnIsDirty = True
            RaisePropertyChanged("POSMarkdownAmount")
        End Set
    End Property

    Public Property POSMarkdownEnabled As Boolean
        Get
            Return m_blnPOSMarkdownEnabled
        End Get
        Set(value As Boolean)
            If Object.Equals(m_blnPOSMarkdownEnabled, value) Then Return
            m_blnPOSMarkdownEnabled = value
            m_blnIsDirty = True
            RaisePropertyChanged("POSMarkdownEnabled")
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
        m_intPOSMarkdownID = CType(drReader(0), Integer)
        m_strPOSMarkdownName = If(drReader.IsDBNull(1), Nothing, CType(drReader(1), String))
        m_intPOSMarkdownType = CType(drReader(2), Integer)
        m_decPOSMarkdownAmount = CType(drReader(3), Decimal)
        m_blnPOSMarkdownEnabled = CType(drReader(4), Boolean)
    End Sub

    ''' <summary>
    ''' A column whose ordinal is -1 is skipped and keeps its default.
    ''' </summary>
    Public Sub New(drReader As SqlDataReader, oOrdinals As Ordinals)
        If oOrdinals.FieldPOSMarkdownID > -1 Then m_intPOSMarkdownID = CType(drReader(oOrdinals.FieldPOSMarkdownID), Integer)
        If oOrdinals.FieldPOSMarkdownName > -1 Then m_strPOSMarkdownName = If(drReader.IsDBNull(oOrdinals.FieldPOSMarkdownName), Nothing, CType(drReader(oOrdinals.FieldPOSMarkdownName), String))
        If oOrdinals.FieldPOSMarkdownType > -1 Then m_intPOSMarkdownType = CType(drReader(oOrdinals.FieldPOSMarkdownType), Integer)
        If oOrdinals.FieldPOSMarkdownAmount > -1 Then m_decPOSMarkdownAmount = CType(drReader(oOrdinals.FieldPOSMarkdownAmount), Decimal)
        If oOrdinals.FieldPOSMarkdownEnabled > -1 Then m_blnPOSMarkdownEnabled = CType(drReader(oOrdinals.FieldPOSMarkdownEnabled), Boolean)
    End Sub
#End Region

#Region "Helper Classes"

    Public NotInheritable Class Ordinals
        Public FieldPOSMarkdownID As Integer
        Public FieldPOSMarkdownName As Integer
        Public FieldPOSMarkdownType As Integer
        Public FieldPOSMarkdownAmount As Integer
        Public FieldPOSMarkdownEnabled As Integer

        Public Sub New(drReader As SqlDataReader, Optional strFieldPrefix As String = Nothing)
            Dim lstFields As New List(Of String)
            For intField As Integer = 0 To drReader.FieldCount - 1
                lstFields.Add(drReader.GetName(intField).ToLower())
            Next
            Me.FieldPOSMarkdownID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "POSMarkdownID").ToLower())
            Me.FieldPOSMarkdownName = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "POSMarkdownName").ToLower())
            Me.FieldPOSMarkdownType = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "POSMarkdownType").ToLower())
            Me.FieldPOSMarkdownAmount = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "POSMarkdownAmount").ToLower())
            Me.FieldPOSMarkdownEnabled = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "POSMarkdownEnabled").ToLower())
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
        scCommand.Parameters(0).Value = If(m_strPOSMarkdownName, DBNull.Value)
        scCommand.Parameters(1).Value = m_intPOSMarkdownType
        scCommand.Parameters(2).Value = m_decPOSMarkdownAmount
        scCommand.Parameters(3).Value = m_blnPOSMarkdownEnabled
    End Sub

    Protected Sub SetParamsUpdate(scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_intPOSMarkdownID
        scCommand.Parameters(1).Value = If(m_strPOSMarkdownName, DBNull.Value)
        scCommand.Parameters(2).Value = m_intPOSMarkdownType
        scCommand.Parameters(3).Value = m_decPOSMarkdownAmount
        scCommand.Parameters(4).Value = m_blnPOSMarkdownEnabled
    End Sub

    Protected Sub SetRowMerge(drRow As DataRow)
        drRow(0) = m_intPOSMarkdownID
        drRow(1) = If(m_strPOSMarkdownName, DBNull.Value)
        drRow(2) = m_intPOSMarkdownType
        drRow(3) = m_decPOSMarkdownAmount
        drRow(4) = m_blnPOSMarkdownEnabled
        drRow(5) = m_blnIsDirty
    End Sub
#End Region

#Region "Loaders"

    Public Shared Function LoadAll(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsPosMarkdown)
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    Public Shared Function LoadByID(intPOSMarkdownID As Integer, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As DbPcsPosMarkdown
        Using scCommand As SqlCommand = CreateSelect(New String() {"[POSMarkdownID] = @POSMarkdownID"}, New SqlParameter() {CreateParam("@POSMarkdownID", SqlDbType.Int, intPOSMarkdownID)}, Nothing, scConnection, stTransaction)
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
                        If drReader.Read() Then POSMarkdownID = drReader(0)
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
    Public Shared Function Save(lstRecords As List(Of DbPcsPosMarkdown), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Changes
        Dim llstRecords As New LinkedList(Of DbPcsPosMarkdown)
        For Each oRecord As DbPcsPosMarkdown In lstRecords
            If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then llstRecords.AddLast(oRecord)
        Next
        Return BulkMerge(llstRecords.ToArray(), True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Creates #Source, uploads the records, merges them, then drops #Source. Inside a caller's
    ''' transaction the drop is skipped after a failure, which the rollback undoes.
    ''' </summary>
    Protected Shared Function BulkMerge(atRecords As DbPcsPosMarkdown(), blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As Changes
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

        For Each oRecord As DbPcsPosMarkdown In atRecords
            oRecord.m_blnIsNew = False
            oRecord.m_blnIsDirty = False
        Next
        Return oChanges
    End Function

    Protected Shared Function ProcessMerge(atRecords As DbPcsPosMarkdown(), scMerge As SqlCommand) As Changes
        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer
        Using drChanges As SqlDataReader = scMerge.ExecuteReader()
            Try
                While drChanges.Read()
                    ' A deleted row has no source row, so its index is NULL.
                    If Not drChanges.IsDBNull(2) Then atRecords(CInt(drChanges(2))).POSMarkdownID = drChanges(0)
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

    Protected Shared Sub UploadMergeRecordsToTemp(atRecords As DbPcsPosMarkdown(), scConnection As SqlConnection, stTransaction As SqlTransaction)
        Using dt As DataTable = CreateBulkMergeTable()
            Dim drRow As DataRow
            For Each oRecord As DbPcsPosMarkdown In atRecords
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
        Const strSQL As String = "CREATE TABLE [#Source] ([POSMarkdownID] INT, [POSMarkdownName] NVARCHAR(MAX), [POSMarkdownType] INT, [POSMarkdownAmount] DECIMAL(29, 9), [POSMarkdownEnabled] BIT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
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
        Dim dt As New DataTable("PosMarkdowns")
        dt.Columns.Add("POSMarkdownID", GetType(Integer))
        dt.Columns.Add("POSMarkdownName", GetType(String))
        dt.Columns.Add("POSMarkdownType", GetType(Integer))
        dt.Columns.Add("POSMarkdownAmount", GetType(Decimal))
        dt.Columns.Add("POSMarkdownEnabled", GetType(Boolean))
        dt.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        Return dt
    End Function
#End Region

#Region "Data access helper functions"

    Protected Shared Function LoadFromCommand(scCommand As SqlCommand) As DbPcsPosMarkdown
        Dim oRecord As DbPcsPosMarkdown = Nothing
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                If drReader.Read() Then oRecord = New DbPcsPosMarkdown(drReader)
            Finally
                drReader.Close()
            End Try
        End Using
        Return oRecord
    End Function

    Protected Shared Function LoadFromCommandList(scCommand As SqlCommand) As List(Of DbPcsPosMarkdown)
        Dim lstRecords As New List(Of DbPcsPosMarkdown)
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                While drReader.Read()
                    lstRecords.Add(New DbPcsPosMarkdown(drReader))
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
        strSQL &= String.Join(", ", EscapedSelectFields) & vbCrLf & "FROM [PosMarkdowns]"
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
        Const strSQL As String = "DECLARE @Output TABLE([POSMarkdownID] INT);" & vbCrLf & "INSERT INTO [PosMarkdowns] ([POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled])" & vbCrLf & "OUTPUT INSERTED.[POSMarkdownID] INTO @Output" & vbCrLf & "VALUES (@POSMarkdownName, @POSMarkdownType, @POSMarkdownAmount, @POSMarkdownEnabled);" & vbCrLf & "SELECT * FROM @Output"
        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@POSMarkdownName", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@POSMarkdownType", SqlDbType.Int)
        scCommand.Parameters.Add("@POSMarkdownAmount", SqlDbType.Decimal)
        scCommand.Parameters.Add("@POSMarkdownEnabled", SqlDbType.Bit)
        Return scCommand
    End Function

    Protected Shared Function CreateUpdate(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Const strSQL As String = "UPDATE [PosMarkdowns]" & vbCrLf & "SET [POSMarkdownName] = @POSMarkdownName, [POSMarkdownType] = @POSMarkdownType, [POSMarkdownAmount] = @POSMarkdownAmount, [POSMarkdownEnabled] = @POSMarkdownEnabled" & vbCrLf & "WHERE ([POSMarkdownID] = @POSMarkdownID)"
        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@POSMarkdownID", SqlDbType.Int)
        scCommand.Parameters.Add("@POSMarkdownName", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@POSMarkdownType", SqlDbType.Int)
        scCommand.Parameters.Add("@POSMarkdownAmount", SqlDbType.Decimal)
        scCommand.Parameters.Add("@POSMarkdownEnabled", SqlDbType.Bit)
        Return scCommand
    End Function

    ''' <summary>
    ''' Rows pair on the key. A matched row is updated only when its __MODIFIED__ flag is set, and
    ''' with delete on, every row missing from #Source is removed.
    ''' </summary>
    Protected Shared Function CreateBulkMerge(blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "DECLARE @Output TABLE([POSMarkdownID] INT, [__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbCrLf
        strSQL &= "MERGE INTO [PosMarkdowns] AS d" & vbCrLf & "USING [#Source] AS s" & vbCrLf & "ON (d.[POSMarkdownID] = s.[POSMarkdownID])" & vbCrLf
        If blnInsert Then
            strSQL &= "WHEN NOT MATCHED BY TARGET" & vbCrLf & "    THEN INSERT ([POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled])" & vbCrLf & "    VALUES (s.[POSMarkdownName], s.[POSMarkdownType], s.[POSMarkdownAmount], s.[POSMarkdownEnabled])" & vbCrLf
        End If
        If blnDelete Then
            strSQL &= "WHEN NOT MATCHED BY SOURCE" & vbCrLf & "    THEN DELETE" & vbCrLf
        End If
        If blnUpdate Then
            strSQL &= "WHEN MATCHED AND [" & BULK_MERGE_MODIFIED_FLAG_FIELD & "] = 1" & vbCrLf & "    THEN UPDATE SET d.[POSMarkdownName] = s.[POSMarkdownName], d.[POSMarkdownType] = s.[POSMarkdownType], d.[POSMarkdownAmount] = s.[POSMarkdownAmount], d.[POSMarkdownEnabled] = s.[POSMarkdownEnabled]" & vbCrLf
        End If
        strSQL &= "OUTPUT INSERTED.[POSMarkdownID], $action, s.[__RecordIndex__] INTO @Output;" & vbCrLf
        strSQL &= "SELECT * FROM @Output"
        Return New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
    End Function
#End Region

#Region "Selector Methods"
    Public Shared Function LoadAllActive(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsPosMarkdown)
        Using scCommand As SqlCommand = CreateSelect(New String() {"[POSMarkdownEnabled] = 1"}, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function
#End Region

End Class
