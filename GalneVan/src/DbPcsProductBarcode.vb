Imports System.Data.SqlClient
Imports System.ComponentModel

''' <summary>
''' One row of [ProductBarcodes]. New objects are new, loaded ones are clean, and every setter but the
''' key's marks the record dirty. The shared Save moves a list through the temp table #Source.
''' </summary>
Public Class DbPcsProductBarcode
    Implements INotifyPropertyChanged

    Public Const SQLTIMEOUT As Integer = 30
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

#Region "Fields"
    Private m_strfldProductCode As String
    Private m_lngfldProductAltBarcodes As Long
    Private m_strfldProductAltSupplier As String
    Private m_strfldProductAltSupplierCode As String

    Private m_blnIsNew As Boolean
    Private m_blnIsDirty As Boolean

    Public Shared ReadOnly EscapedSelectFields As String() = New String() {"[fldProductCode]", "[fldProductAltBarcodes]", "[fldProductAltSupplier]", "[fldProductAltSupplierCode]"}
#End Region

#Region "Properties"

    Public Property fldProductCode As String
        Get
            Return m_strfldProductCode
        End Get
        Set(value As String)
            If Object.Equals(m_strfldProductCode, value) Then Return
            m_strfldProductCode = value
            RaisePropertyChanged("fldProductCode")
        End Set
    End Property

    Public Property fldProductAltBarcodes As Long
        Get
            Return m_lngfldProductAltBarcodes
        End Get
        Set(value As Long)
            If Object.Equals(m_lngfldProductAltBarcodes, value) Then Return
            m_lngfldProductAltBarcodes = value
            RaisePropertyChanged("fldProductAltBarcodes")
        End Set
    End Property

    Public Property fldProductAltSupplier As String
        Get
            Return m_strfldProductAltSupplier
        End Get
        Set(value As String)
            If Object.Equals(m_strfldProductAltSupplier, value) Then Return
            m_strfldProductAltSupplier = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductAltSupplier")
        End Set
    End Property

    Public Property fldProductAltSupplierCode As String
        Get
            Return m_strfldProductAltSupplierCode
        End Get
        Set(value As String)
            If Object.Equals(m_strfldProductAltSupplierCode, value) Then Return
            m_strfldProductAltSupplierCode = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductAltSupplierCode")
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
        m_strfldProductCode = If(drReader.IsDBNull(0), Nothing, CType(drReader(0), String))
        m_lngfldProductAltBarcodes = CType(drReader(1), Long)
        m_strfldProductAltSupplier = If(drReader.IsDBNull(2), Nothing, CType(drReader(2), String))
        m_strfldProductAltSupplierCode = If(drReader.IsDBNull(3), Nothing, CType(drReader(3), String))
    End Sub

    ''' <summary>
    ''' A column whose ordinal is -1 is skipped and keeps its default.
    ''' </summary>
    Public Sub New(drReader As SqlDataReader, oOrdinals As Ordinals)
        If oOrdinals.FieldfldProductCode > -1 Then m_strfldProductCode = If(drReader.IsDBNull(oOrdinals.FieldfldProductCode), Nothing, CType(drReader(oOrdinals.FieldfldProductCode), String))
        If oOrdinals.FieldfldProductAltBarcodes > -1 Then m_lngfldProductAltBarcodes = CType(drReader(oOrdinals.FieldfldProductAltBarcodes), Long)
        If oOrdinals.FieldfldProductAltSupplier > -1 Then m_strfldProductAltSupplier = If(drReader.IsDBNull(oOrdinals.FieldfldProductAltSupplier), Nothing, CType(drReader(oOrdinals.FieldfldProductAltSupplier), String))
        If oOrdinals.FieldfldProductAltSupplierCode > -1 Then m_strfldProductAltSupplierCode = If(drReader.IsDBNull(oOrdinals.FieldfldProductAltSupplierCode), Nothing, CType(drReader(oOrdinals.FieldfldProductAltSupplierCode), String))
    End Sub
#End Region

#Region "Helper Classes"

    Public NotInheritable Class Ordinals
        Public FieldfldProductCode As Integer
        Public FieldfldProductAltBarcodes As Integer
        Public FieldfldProductAltSupplier As Integer
        Public FieldfldProductAltSupplierCode As Integer

        Public Sub New(drReader As SqlDataReader, Optional strFieldPrefix As String = Nothing)
            Dim lstFields As New List(Of String)
            For intField As Integer = 0 To drReader.FieldCount - 1
                lstFields.Add(drReader.GetName(intField).ToLower())
            Next
            Me.FieldfldProductCode = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductCode").ToLower())
            Me.FieldfldProductAltBarcodes = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductAltBarcodes").ToLower())
            Me.FieldfldProductAltSupplier = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductAltSupplier").ToLower())
            Me.FieldfldProductAltSupplierCode = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductAltSupplierCode").ToLower())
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
        scCommand.Parameters(0).Value = If(m_strfldProductCode, DBNull.Value)
        scCommand.Parameters(1).Value = m_lngfldProductAltBarcodes
        scCommand.Parameters(2).Value = If(m_strfldProductAltSupplier, DBNull.Value)
        scCommand.Parameters(3).Value = If(m_strfldProductAltSupplierCode, DBNull.Value)
    End Sub

    Protected Sub SetParamsUpdate(scCommand As SqlCommand)
        scCommand.Parameters(0).Value = If(m_strfldProductCode, DBNull.Value)
        scCommand.Parameters(1).Value = m_lngfldProductAltBarcodes
        scCommand.Parameters(2).Value = If(m_strfldProductAltSupplier, DBNull.Value)
        scCommand.Parameters(3).Value = If(m_strfldProductAltSupplierCode, DBNull.Value)
    End Sub

    Protected Sub SetRowMerge(drRow As DataRow)
        drRow(0) = If(m_strfldProductCode, DBNull.Value)
        drRow(1) = m_lngfldProductAltBarcodes
        drRow(2) = If(m_strfldProductAltSupplier, DBNull.Value)
        drRow(3) = If(m_strfldProductAltSupplierCode, DBNull.Value)
        drRow(4) = m_blnIsDirty
    End Sub
#End Region

#Region "Loaders"

    Public Shared Function LoadAll(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsProductBarcode)
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    Public Shared Function LoadByID(strfldProductCode As String, lngfldProductAltBarcodes As Long, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As DbPcsProductBarcode
        Using scCommand As SqlCommand = CreateSelect(New String() {"[fldProductCode] = @fldProductCode", "[fldProductAltBarcodes] = @fldProductAltBarcodes"}, New SqlParameter() {CreateParam("@fldProductCode", SqlDbType.VarChar, strfldProductCode), CreateParam("@fldProductAltBarcodes", SqlDbType.BigInt, lngfldProductAltBarcodes)}, Nothing, scConnection, stTransaction)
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
    Public Shared Function Save(lstRecords As List(Of DbPcsProductBarcode), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Changes
        Dim llstRecords As New LinkedList(Of DbPcsProductBarcode)
        For Each oRecord As DbPcsProductBarcode In lstRecords
            If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then llstRecords.AddLast(oRecord)
        Next
        Return BulkMerge(llstRecords.ToArray(), True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Creates #Source, uploads the records, merges them, then drops #Source. Inside a caller's
    ''' transaction the drop is skipped after a failure, which the rollback undoes.
    ''' </summary>
    Protected Shared Function BulkMerge(atRecords As DbPcsProductBarcode(), blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As Changes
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

        For Each oRecord As DbPcsProductBarcode In atRecords
            oRecord.m_blnIsNew = False
            oRecord.m_blnIsDirty = False
        Next
        Return oChanges
    End Function

    Protected Shared Function ProcessMerge(atRecords As DbPcsProductBarcode(), scMerge As SqlCommand) As Changes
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

    Protected Shared Sub UploadMergeRecordsToTemp(atRecords As DbPcsProductBarcode(), scConnection As SqlConnection, stTransaction As SqlTransaction)
        Using dt As DataTable = CreateBulkMergeTable()
            Dim drRow As DataRow
            For Each oRecord As DbPcsProductBarcode In atRecords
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
        Const strSQL As String = "CREATE TABLE [#Source] ([fldProductCode] VARCHAR(MAX), [fldProductAltBarcodes] BIGINT, [fldProductAltSupplier] VARCHAR(MAX), [fldProductAltSupplierCode] NVARCHAR(MAX), [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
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
        Dim dt As New DataTable("ProductBarcodes")
        dt.Columns.Add("fldProductCode", GetType(String))
        dt.Columns.Add("fldProductAltBarcodes", GetType(Long))
        dt.Columns.Add("fldProductAltSupplier", GetType(String))
        dt.Columns.Add("fldProductAltSupplierCode", GetType(String))
        dt.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        Return dt
    End Function
#End Region

#Region "Data access helper functions"

    Protected Shared Function LoadFromCommand(scCommand As SqlCommand) As DbPcsProductBarcode
        Dim oRecord As DbPcsProductBarcode = Nothing
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                If drReader.Read() Then oRecord = New DbPcsProductBarcode(drReader)
            Finally
                drReader.Close()
            End Try
        End Using
        Return oRecord
    End Function

    Protected Shared Function LoadFromCommandList(scCommand As SqlCommand) As List(Of DbPcsProductBarcode)
        Dim lstRecords As New List(Of DbPcsProductBarcode)
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                While drReader.Read()
                    lstRecords.Add(New DbPcsProductBarcode(drReader))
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
        strSQL &= String.Join(", ", EscapedSelectFields) & vbCrLf & "FROM [ProductBarcodes]"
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
        Const strSQL As String = "INSERT INTO [ProductBarcodes] ([fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode])" & vbCrLf & "VALUES (@fldProductCode, @fldProductAltBarcodes, @fldProductAltSupplier, @fldProductAltSupplierCode)"
        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@fldProductCode", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldProductAltBarcodes", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldProductAltSupplier", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldProductAltSupplierCode", SqlDbType.NVarChar)
        Return scCommand
    End Function

    Protected Shared Function CreateUpdate(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Const strSQL As String = "UPDATE [ProductBarcodes]" & vbCrLf & "SET [fldProductAltSupplier] = @fldProductAltSupplier, [fldProductAltSupplierCode] = @fldProductAltSupplierCode" & vbCrLf & "WHERE ([fldProductCode] = @fldProductCode AND [fldProductAltBarcodes] = @fldProductAltBarcodes)"
        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@fldProductCode", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldProductAltBarcodes", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldProductAltSupplier", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldProductAltSupplierCode", SqlDbType.NVarChar)
        Return scCommand
    End Function

    ''' <summary>
    ''' Rows pair on the key. A matched row is updated only when its __MODIFIED__ flag is set, and
    ''' with delete on, every row missing from #Source is removed.
    ''' </summary>
    Protected Shared Function CreateBulkMerge(blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbCrLf
        strSQL &= "MERGE INTO [ProductBarcodes] AS d" & vbCrLf & "USING [#Source] AS s" & vbCrLf & "ON (d.[fldProductCode] = s.[fldProductCode] AND d.[fldProductAltBarcodes] = s.[fldProductAltBarcodes])" & vbCrLf
        If blnInsert Then
            strSQL &= "WHEN NOT MATCHED BY TARGET" & vbCrLf & "    THEN INSERT ([fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode])" & vbCrLf & "    VALUES (s.[fldProductCode], s.[fldProductAltBarcodes], s.[fldProductAltSupplier], s.[fldProductAltSupplierCode])" & vbCrLf
        End If
        If blnDelete Then
            strSQL &= "WHEN NOT MATCHED BY SOURCE" & vbCrLf & "    THEN DELETE" & vbCrLf
        End If
        If blnUpdate Then
            strSQL &= "WHEN MATCHED AND [" & BULK_MERGE_MODIFIED_FLAG_FIELD & "] = 1" & vbCrLf & "    THEN UPDATE SET d.[fldProductAltSupplier] = s.[fldProductAltSupplier], d.[fldProductAltSupplierCode] = s.[fldProductAltSupplierCode]" & vbCrLf
        End If
        strSQL &= "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbCrLf
        strSQL &= "SELECT * FROM @Output"
        Return New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
    End Function
#End Region

End Class
