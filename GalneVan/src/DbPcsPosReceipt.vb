Imports System.Data.SqlClient
Imports System.ComponentModel

''' <summary>
''' One row of [PosReceipts]. New objects are new, loaded ones are clean, and every setter but the
''' key's marks the record dirty. The shared Save moves a list through the temp table #Source.
''' </summary>
Public Class DbPcsPosReceipt
    Implements INotifyPropertyChanged

    Public Const SQLTIMEOUT As Integer = 30
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

#Region "Fields"
    Private m_strReceiptName As String
    Private m_intReceiptSortOrder As Integer
    Private m_strReceiptXslt As String

    Private m_blnIsNew As Boolean
    Private m_blnIsDirty As Boolean

    Public Shared ReadOnly EscapedSelectFields As String() = New String() {"[ReceiptName]", "[ReceiptSortOrder]", "[ReceiptXslt]"}
#End Region

#Region "Properties"

    Public Property ReceiptName As String
        Get
            Return m_strReceiptName
        End Get
        Set(value As String)
            If Object.Equals(m_strReceiptName, value) Then Return
            m_strReceiptName = value
            RaisePropertyChanged("ReceiptName")
        End Set
    End Property

    Public Property ReceiptSortOrder As Integer
        Get
            Return m_intReceiptSortOrder
        End Get
        Set(value As Integer)
            If Object.Equals(m_intReceiptSortOrder, value) Then Return
            m_intReceiptSortOrder = value
            m_blnIsDirty = True
            RaisePropertyChanged("ReceiptSortOrder")
        End Set
    End Property

    Public Property ReceiptXslt As String
        Get
            Return m_strReceiptXslt
        End Get
        Set(value As String)
            If Object.Equals(m_strReceiptXslt, value) Then Return
            m_strReceiptXslt = value
            m_blnIsDirty = True
            RaisePropertyChanged("ReceiptXslt")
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
        m_strReceiptName = If(drReader.IsDBNull(0), Nothing, CType(drReader(0), String))
        m_intReceiptSortOrder = CType(drReader(1), Integer)
        m_strReceiptXslt = If(drReader.IsDBNull(2), Nothing, CType(drReader(2), String))
    End Sub

    ''' <summary>
    ''' A column whose ordinal is -1 is skipped and keeps its default.
    ''' </summary>
    Public Sub New(drReader As SqlDataReader, oOrdinals As Ordinals)
        If oOrdinals.FieldReceiptName > -1 Then m_strReceiptName = If(drReader.IsDBNull(oOrdinals.FieldReceiptName), Nothing, CType(drReader(oOrdinals.FieldReceiptName), String))
        If oOrdinals.FieldReceiptSortOrder > -1 Then m_intReceiptSortOrder = CType(drReader(oOrdinals.FieldReceiptSortOrder), Integer)
        If oOrdinals.FieldReceiptXslt > -1 Then m_strReceiptXslt = If(drReader.IsDBNull(oOrdinals.FieldReceiptXslt), Nothing, CType(drReader(oOrdinals.FieldReceiptXslt), String))
    End Sub
#End Region

#Region "Helper Classes"

    Public NotInheritable Class Ordinals
        Public FieldReceiptName As Integer
        Public FieldReceiptSortOrder As Integer
        Public FieldReceiptXslt As Integer

        Public Sub New(drReader As SqlDataReader, Optional strFieldPrefix As String = Nothing)
            Dim lstFields As New List(Of String)
            For intField As Integer = 0 To drReader.FieldCount - 1
                lstFields.Add(drReader.GetName(intField).ToLower())
            Next
            Me.FieldReceiptName = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "ReceiptName").ToLower())
            Me.FieldReceiptSortOrder = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "ReceiptSortOrder").ToLower())
            Me.FieldReceiptXslt = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "ReceiptXslt").ToLower())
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
        scCommand.Parameters(0).Value = If(m_strReceiptName, DBNull.Value)
        scCommand.Parameters(1).Value = m_intReceiptSortOrder
        scCommand.Parameters(2).Value = If(m_strReceiptXslt, DBNull.Value)
    End Sub

    Protected Sub SetParamsUpdate(scCommand As SqlCommand)
        scCommand.Parameters(0).Value = If(m_strReceiptName, DBNull.Value)
        scCommand.Parameters(1).Value = m_intReceiptSortOrder
        scCommand.Parameters(2).Value = If(m_strReceiptXslt, DBNull.Value)
    End Sub

    Protected Sub SetRowMerge(drRow As DataRow)
        drRow(0) = If(m_strReceiptName, DBNull.Value)
        drRow(1) = m_intReceiptSortOrder
        drRow(2) = If(m_strReceiptXslt, DBNull.Value)
        drRow(3) = m_blnIsDirty
    End Sub
#End Region

#Region "Loaders"

    Public Shared Function LoadAll(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsPosReceipt)
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    Public Shared Function LoadByID(strReceiptName As String, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As DbPcsPosReceipt
        Using scCommand As SqlCommand = CreateSelect(New String() {"[ReceiptName] = @ReceiptName"}, New SqlParameter() {CreateParam("@ReceiptName", SqlDbType.VarChar, strReceiptName)}, Nothing, scConnection, stTransaction)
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
    Public Shared Function Save(lstRecords As List(Of DbPcsPosReceipt), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Changes
        Dim llstRecords As New LinkedList(Of DbPcsPosReceipt)
        For Each oRecord As DbPcsPosReceipt In lstRecords
            If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then llstRecords.AddLast(oRecord)
        Next
        Return BulkMerge(llstRecords.ToArray(), True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Creates #Source, uploads the records, merges them, then drops #Source. Inside a caller's
    ''' transaction the drop is skipped after a failure, which the rollback undoes.
    ''' </summary>
    Protected Shared Function BulkMerge(atRecords As DbPcsPosReceipt(), blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As Changes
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

        For Each oRecord As DbPcsPosReceipt In atRecords
            oRecord.m_blnIsNew = False
            oRecord.m_blnIsDirty = False
        Next
        Return oChanges
    End Function

    Protected Shared Function ProcessMerge(atRecords As DbPcsPosReceipt(), scMerge As SqlCommand) As Changes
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

    Protected Shared Sub UploadMergeRecordsToTemp(atRecords As DbPcsPosReceipt(), scConnection As SqlConnection, stTransaction As SqlTransaction)
        Using dt As DataTable = CreateBulkMergeTable()
            Dim drRow As DataRow
            For Each oRecord As DbPcsPosReceipt In atRecords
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
        Const strSQL As String = "CREATE TABLE [#Source] ([ReceiptName] VARCHAR(MAX), [ReceiptSortOrder] INT, [ReceiptXslt] VARCHAR(MAX), [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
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
        Dim dt As New DataTable("PosReceipts")
        dt.Columns.Add("ReceiptName", GetType(String))
        dt.Columns.Add("ReceiptSortOrder", GetType(Integer))
        dt.Columns.Add("ReceiptXslt", GetType(String))
        dt.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        Return dt
    End Function
#End Region

#Region "Data access helper functions"

    Protected Shared Function LoadFromCommand(scCommand As SqlCommand) As DbPcsPosReceipt
        Dim oRecord As DbPcsPosReceipt = Nothing
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                If drReader.Read() Then oRecord = New DbPcsPosReceipt(drReader)
            Finally
                drReader.Close()
            End Try
        End Using
        Return oRecord
    End Function

    Protected Shared Function LoadFromCommandList(scCommand As SqlCommand) As List(Of DbPcsPosReceipt)
        Dim lstRecords As New List(Of DbPcsPosReceipt)
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                While drReader.Read()
                    lstRecords.Add(New DbPcsPosReceipt(drReader))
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
        strSQL &= String.Join(", ", EscapedSelectFields) & vbCrLf & "FROM [PosReceipts]"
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
        Const strSQL As String = "INSERT INTO [PosReceipts] ([ReceiptName], [ReceiptSortOrder], [ReceiptXslt])" & vbCrLf & "VALUES (@ReceiptName, @ReceiptSortOrder, @ReceiptXslt)"
        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@ReceiptName", SqlDbType.VarChar)
        scCommand.Parameters.Add("@ReceiptSortOrder", SqlDbType.Int)
        scCommand.Parameters.Add("@ReceiptXslt", SqlDbType.VarChar)
        Return scCommand
    End Function

    Protected Shared Function CreateUpdate(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Const strSQL As String = "UPDATE [PosReceipts]" & vbCrLf & "SET [ReceiptSortOrder] = @ReceiptSortOrder, [ReceiptXslt] = @ReceiptXslt" & vbCrLf & "WHERE ([ReceiptName] = @ReceiptName)"
        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@ReceiptName", SqlDbType.VarChar)
        scCommand.Parameters.Add("@ReceiptSortOrder", SqlDbType.Int)
        scCommand.Parameters.Add("@ReceiptXslt", SqlDbType.VarChar)
        Return scCommand
    End Function

    ''' <summary>
    ''' Rows pair on the key. A matched row is updated only when its __MODIFIED__ flag is set, and
    ''' with delete on, every row missing from #Source is removed.
    ''' </summary>
    Protected Shared Function CreateBulkMerge(blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbCrLf
        strSQL &= "MERGE INTO [PosReceipts] AS d" & vbCrLf & "USING [#Source] AS s" & vbCrLf & "ON (d.[ReceiptName] = s.[ReceiptName])" & vbCrLf
        If blnInsert Then
            strSQL &= "WHEN NOT MATCHED BY TARGET" & vbCrLf & "    THEN INSERT ([ReceiptName], [ReceiptSortOrder], [ReceiptXslt])" & vbCrLf & "    VALUES (s.[ReceiptName], s.[ReceiptSortOrder], s.[ReceiptXslt])" & vbCrLf
        End If
        If blnDelete Then
            strSQL &= "WHEN NOT MATCHED BY SOURCE" & vbCrLf & "    THEN DELETE" & vbCrLf
        End If
        If blnUpdate Then
            strSQL &= "WHEN MATCHED AND [" & BULK_MERGE_MODIFIED_FLAG_FIELD & "] = 1" & vbCrLf & "    THEN UPDATE SET d.[ReceiptSortOrder] = s.[ReceiptSortOrder], d.[ReceiptXslt] = s.[ReceiptXslt]" & vbCrLf
        End If
        strSQL &= "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbCrLf
        strSQL &= "SELECT * FROM @Output"
        Return New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
    End Function
#End Region

#Region "Selector Methods"
    Public Shared Function DoesSaleReceiptTemplateExist(strReceiptName As String, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Boolean
        Return LoadByID(strReceiptName, scConnection, stTransaction) IsNot Nothing
    End Function

    Public Shared Function GetReceiptXslt(strReceiptName As String, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As String
        Dim oReceipt As DbPcsPosReceipt = LoadByID(strReceiptName, scConnection, stTransaction)
        Return If(oReceipt Is Nothing, Nothing, oReceipt.ReceiptXslt)
    End Function

    ''' <summary>
    ''' One past the highest sort order; 1 when there are no receipts.
    ''' </summary>
    Public Shared Function GetNextReceiptSortOrder(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Integer
        Using scCommand As New SqlCommand("SELECT ISNULL(MAX([ReceiptSortOrder]), 0) + 1 FROM [PosReceipts]", scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
            Return CInt(scCommand.ExecuteScalar())
        End Using
    End Function
#End Region

End Class
