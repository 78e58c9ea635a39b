Imports System.Data.SqlClient
Imports System.ComponentModel

''' <summary>
''' One row of [ProductLocation]. New objects are new, loaded ones are clean, and every setter but the
''' key's marks the record dirty. The shared Save moves a list through the temp table #Source.
''' </summary>
Public Class DbPcsProductLocation
    Implements INotifyPropertyChanged

    Public Const SQLTIMEOUT As Integer = 30
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

#Region "Fields"
    Private m_lngfldProductLocationID As Long
    Private m_strfldProductLocationDescription As String
    Private m_blnfldProductLocationActive As Boolean

    Private m_blnIsNew As Boolean
    Private m_blnIsDirty As Boolean

    Public Shared ReadOnly EscapedSelectFields As String() = New String() {"[fldProductLocationID]", "[fldProductLocationDescription]", "[fldProductLocationActive]"}
#End Region

#Region "Properties"

    Public Property fldProductLocationID As Long
        Get
            Return m_lngfldProductLocationID
        End Get
        Set(value As Long)
            If Object.Equals(m_lngfldProductLocationID, value) Then Return
            m_lngfldProductLocationID = value
            RaisePropertyChanged("fldProductLocationID")
        End Set
    End Property

    Public Property fldProductLocationDescription As String
        Get
            Return m_strfldProductLocationDescription
        End Get
        Set(value As String)
            If Object.Equals(m_strfldProductLocationDescription, value) Then Return
            m_strfldProductLocationDescription = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductLocationDescription")
        End Set
    End Property

    Public Property fldProductLocationActive As Boolean
        Get
            Return m_blnfldProductLocationActive
        End Get
        Set(value As Boolean)
            If Object.Equals(m_blnfldProductLocationActive, value) Then Return
            m_blnfldProductLocationActive = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductLocationActive")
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
        m_lngfldProductLocationID = CType(drReader(0), Long)
        m_strfldProductLocationDescription = If(drReader.IsDBNull(1), Nothing, CType(drReader(1), String))
        m_blnfldProductLocationActive = CType(drReader(2), Boolean)
    End Sub

    ''' <summary>
    ''' A column whose ordinal is -1 is skipped and keeps its default.
    ''' </summary>
    Public Sub New(drReader As SqlDataReader, oOrdinals As Ordinals)
        If oOrdinals.FieldfldProductLocationID > -1 Then m_lngfldProductLocationID = CType(drReader(oOrdinals.FieldfldProductLocationID), Long)
        If oOrdinals.FieldfldProductLocationDescription > -1 Then m_strfldProductLocationDescription = If(drReader.IsDBNull(oOrdinals.FieldfldProductLocationDescription), Nothing, CType(drReader(oOrdinals.FieldfldProductLocationDescription), String))
        If oOrdinals.FieldfldProductLocationActive > -1 Then m_blnfldProductLocationActive = CType(drReader(oOrdinals.FieldfldProductLocationActive), Boolean)
    End Sub
#End Region

#Region "Helper Classes"

    Public NotInheritable Class Ordinals
        Public FieldfldProductLocationID As Integer
        Public FieldfldProductLocationDescription As Integer
        Public FieldfldProductLocationActive As Integer

        Public Sub New(drReader As SqlDataReader, Optional strFieldPrefix As String = Nothing)
            Dim lstFields As New List(Of String)
            For intField As Integer = 0 To drReader.FieldCount - 1
                lstFields.Add(drReader.GetName(intField).ToLower())
            Next
            Me.FieldfldProductLocationID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductLocationID").ToLower())
            Me.FieldfldProductLocationDescription = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductLocationDescription").ToLower())
            Me.FieldfldProductLocationActive = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductLocationActive").ToLower())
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
        scCommand.Parameters(0).Value = If(m_strfldProductLocationDescription, DBNull.Value)
        scCommand.Parameters(1).Value = m_blnfldProductLocationActive
    End Sub

    Protected Sub SetParamsUpdate(scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_lngfldProductLocationID
        scCommand.Parameters(1).Value = If(m_strfldProductLocationDescription, DBNull.Value)
        scCommand.Parameters(2).Value = m_blnfldProductLocationActive
    End Sub

    Protected Sub SetRowMerge(drRow As DataRow)
        drRow(0) = m_lngfldProductLocationID
        drRow(1) = If(m_strfldProductLocationDescription, DBNull.Value)
        drRow(2) = m_blnfldProductLocationActive
        drRow(3) = m_blnIsDirty
    End Sub
#End Region

#Region "Loaders"

    Public Shared Function LoadAll(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsProductLocation)
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    Public Shared Function LoadByID(lngfldProductLocationID As Long, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As DbPcsProductLocation
        Using scCommand As SqlCommand = CreateSelect(New String() {"[fldProductLocationID] = @fldProductLocationID"}, New SqlParameter() {CreateParam("@fldProductLocationID", SqlDbType.BigInt, lngfldProductLocationID)}, Nothing, scConnection, stTransaction)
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
                        If drReader.Read() Then fldProductLocationID = drReader(0)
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
    Public Shared Function Save(lstRecords As List(Of DbPcsProductLocation), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Changes
        Dim llstRecords As New LinkedList(Of DbPcsProductLocation)
        For Each oRecord As DbPcsProductLocation In lstRecords
            If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then llstRecords.AddLast(oRecord)
        Next
        Return BulkMerge(llstRecords.ToArray(), True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Creates #Source, uploads the records, merges them, then drops #Source. Inside a caller's
    ''' transaction the drop is skipped after a failure, which the rollback undoes.
    ''' </summary>
    Protected Shared Function BulkMerge(atRecords As DbPcsProductLocation(), blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As Changes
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

        For Each oRecord As DbPcsProductLocation In atRecords
            oRecord.m_blnIsNew = False
            oRecord.m_blnIsDirty = False
        Next
        Return oChanges
    End Function

    Protected Shared Function ProcessMerge(atRecords As DbPcsProductLocation(), scMerge As SqlCommand) As Changes
        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer
        Using drChanges As SqlDataReader = scMerge.ExecuteReader()
            Try
                While drChanges.Read()
                    ' A deleted row has no source row, so its index is NULL.
                    If Not drChanges.IsDBNull(2) Then atRecords(CInt(drChanges(2))).fldProductLocationID = drChanges(0)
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

    Protected Shared Sub UploadMergeRecordsToTemp(atRecords As DbPcsProductLocation(), scConnection As SqlConnection, stTransaction As SqlTransaction)
        Using dt As DataTable = CreateBulkMergeTable()
            Dim drRow As DataRow
            For Each oRecord As DbPcsProductLocation In atRecords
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
        Const strSQL As String = "CREATE TABLE [#Source] ([fldProductLocationID] BIGINT, [fldProductLocationDescription] VARCHAR(MAX), [fldProductLocationActive] BIT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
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
        Dim dt As New DataTable("ProductLocation")
        dt.Columns.Add("fldProductLocationID", GetType(Long))
        dt.Columns.Add("fldProductLocationDescription", GetType(String))
        dt.Columns.Add("fldProductLocationActive", GetType(Boolean))
        dt.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        Return dt
    End Function
#End Region

#Region "Data access helper functions"

    Protected Shared Function LoadFromCommand(scCommand As SqlCommand) As DbPcsProductLocation
        Dim oRecord As DbPcsProductLocation = Nothing
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                If drReader.Read() Then oRecord = New DbPcsProductLocation(drReader)
            Finally
                drReader.Close()
            End Try
        End Using
        Return oRecord
    End Function

    Protected Shared Function LoadFromCommandList(scCommand As SqlCommand) As List(Of DbPcsProductLocation)
        Dim lstRecords As New List(Of DbPcsProductLocation)
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                While drReader.Read()
                    lstRecords.Add(New DbPcsProductLocation(drReader))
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
        strSQL &= String.Join(", ", EscapedSelectFields) & vbCrLf & "FROM [ProductLocation]"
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
        Const strSQL As String = "DECLARE @Output TABLE([fldProductLocationID] BIGINT);" & vbCrLf & "INSERT INTO [ProductLocation] ([fldProductLocationDescription], [fldProductLocationActive])" & vbCrLf & "OUTPUT INSERTED.[fldProductLocationID] INTO @Output" & vbCrLf & "VALUES (@fldProductLocationDescription, @fldProductLocationActive);" & vbCrLf & "SELECT * FROM @Output"
        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@fldProductLocationDescription", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldProductLocationActive", SqlDbType.Bit)
        Return scCommand
    End Function

    Protected Shared Function CreateUpdate(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Const strSQL As String = "UPDATE [ProductLocation]" & vbCrLf & "SET [fldProductLocationDescription] = @fldProductLocationDescription, [fldProductLocationActive] = @fldProductLocationActive" & vbCrLf & "WHERE ([fldProductLocationID] = @fldProductLocationID)"
        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@fldProductLocationID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldProductLocationDescription", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldProductLocationActive", SqlDbType.Bit)
        Return scCommand
    End Function

    ''' <summary>
    ''' Rows pair on the key. A matched row is updated only when its __MODIFIED__ flag is set, and
    ''' with delete on, every row missing from #Source is removed.
    ''' </summary>
    Protected Shared Function CreateBulkMerge(blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "DECLARE @Output TABLE([fldProductLocationID] BIGINT, [__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbCrLf
        strSQL &= "MERGE INTO [ProductLocation] AS d" & vbCrLf & "USING [#Source] AS s" & vbCrLf & "ON (d.[fldProductLocationID] = s.[fldProductLocationID])" & vbCrLf
        If blnInsert Then
            strSQL &= "WHEN NOT MATCHED BY TARGET" & vbCrLf & "    THEN INSERT ([fldProductLocationDescription], [fldProductLocationActive])" & vbCrLf & "    VALUES (s.[fldProductLocationDescription], s.[fldProductLocationActive])" & vbCrLf
        End If
        If blnDelete Then
            strSQL &= "WHEN NOT MATCHED BY SOURCE" & vbCrLf & "    THEN DELETE" & vbCrLf
        End If
        If blnUpdate Then
            strSQL &= "WHEN MATCHED AND [" & BULK_MERGE_MODIFIED_FLAG_FIELD & "] = 1" & vbCrLf & "    THEN UPDATE SET d.[fldProductLocationDescription] = s.[fldProductLocationDescription], d.[fldProductLocationActive] = s.[fldProductLocationActive]" & vbCrLf
        End If
        strSQL &= "OUTPUT INSERTED.[fldProductLocationID], $action, s.[__RecordIndex__] INTO @Output;" & vbCrLf
        strSQL &= "SELECT * FROM @Output"
        Return New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
    End Function
#End Region

End Class
