Imports System.Data.SqlClient
Imports System.ComponentModel

''' <summary>
''' One row of [ProductSuppliers]. New objects are new, loaded ones are clean, and every setter but the
''' key's marks the record dirty. The shared Save moves a list through the temp table #Source.
''' </summary>
Public Class DbPcsProductSupplier
    Implements INotifyPropertyChanged

    Public Const SQLTIMEOUT As Integer = 30
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

#Region "Fields"
    Private m_gProductSuppliersID As Guid
    Private m_strfldProductCode As String
    Private m_strfldSupplierCode As String
    Private m_intProductSuppliersOrder As Nullable(Of Integer)
    Private m_strProductSuppliersCode As String
    Private m_blnProductSuppliersIsActive As Nullable(Of Boolean)

    Private m_blnIsNew As Boolean
    Private m_blnIsDirty As Boolean

    Public Shared ReadOnly EscapedSelectFields As String() = New String() {"[ProductSuppliersID]", "[fldProductCode]", "[fldSupplierCode]", "[ProductSuppliersOrder]", "[ProductSuppliersCode]", "[ProductSuppliersIsActive]"}
#End Region

#Region "Properties"

    Public Property ProductSuppliersID As Guid
        Get
            Return m_gProductSuppliersID
        End Get
        Set(value As Guid)
            If Object.Equals(m_gProductSuppliersID, value) Then Return
            m_gProductSuppliersID = value
            RaisePropertyChanged("ProductSuppliersID")
        End Set
    End Property

    Public Property fldProductCode As String
        Get
            Return m_strfldProductCode
        End Get
        Set(value As String)
            If Object.Equals(m_strfldProductCode, value) Then Return
            m_strfldProductCode = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductCode")
        End Set
    End Property

    Public Property fldSupplierCode As String
        Get
            Return m_strfldSupplierCode
        End Get
        Set(value As String)
            If Object.Equals(m_strfldSupplierCode, value) Then Return
            m_strfldSupplierCode = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldSupplierCode")
        End Set
    End Property

    Public Property ProductSuppliersOrder As Nullable(Of Integer)
        Get
            Return m_intProductSuppliersOrder
        End Get
        Set(value As Nullable(Of Integer))
            If Object.Equals(m_intProductSuppliersOrder, value) Then Return
            m_intProductSuppliersOrder = value
            m_blnIsDirty = True
            RaisePropertyChanged("ProductSuppliersOrder")
        End Set
    End Property

    Public Property ProductSuppliersCode As String
        Get
            Return m_strProductSuppliersCode
        End Get
        Set(value As String)
            If Object.Equals(m_strProductSuppliersCode, value) Then Return
            m_strProductSuppliersCode = value
            m_blnIsDirty = True
            RaisePropertyChanged("ProductSuppliersCode")
        End Set
    End Property

    Public Property ProductSuppliersIsActive As Nullable(Of Boolean)
        Get
            Return m_blnProductSuppliersIsActive
        End Get
        Set(value As Nullable(Of Boolean))
            If Object.Equals(m_blnProductSuppliersIsActive, value) Then Return
            m_blnProductSuppliersIsActive = value
            m_blnIsDirty = True
            RaisePropertyChanged("ProductSuppliersIsActive")
        End Set
    End Property
#End Region

#Region "Constructors"

    Public Sub New()
        m_gProductSuppliersID = Guid.NewGuid()
        m_blnIsNew = True
    End Sub

    ''' <summary>
    ''' Reads by position, in the order of EscapedSelectFields.
    ''' </summary>
    Protected Sub New(drReader As SqlDataReader)
        m_gProductSuppliersID = CType(drReader(0), Guid)
        m_strfldProductCode = If(drReader.IsDBNull(1), Nothing, CType(drReader(1), String))
        m_strfldSupplierCode = If(drReader.IsDBNull(2), Nothing, CType(drReader(2), String))
        m_intProductSuppliersOrder = If(drReader.IsDBNull(3), New Nullable(Of Integer), CType(drReader(3), Integer))
        m_strProductSuppliersCode = If(drReader.IsDBNull(4), Nothing, CType(drReader(4), String))
        m_blnProductSuppliersIsActive = If(drReader.IsDBNull(5), New Nullable(Of Boolean), CType(drReader(5), Boolean))
    End Sub

    ''' <summary>
    ''' A column whose ordinal is -1 is skipped and keeps its default.
    ''' </summary>
    Public Sub New(drReader As SqlDataReader, oOrdinals As Ordinals)
        If oOrdinals.FieldProductSuppliersID > -1 Then m_gProductSuppliersID = CType(drReader(oOrdinals.FieldProductSuppliersID), Guid)
        If oOrdinals.FieldfldProductCode > -1 Then m_strfldProductCode = If(drReader.IsDBNull(oOrdinals.FieldfldProductCode), Nothing, CType(drReader(oOrdinals.FieldfldProductCode), String))
        If oOrdinals.FieldfldSupplierCode > -1 Then m_strfldSupplierCode = If(drReader.IsDBNull(oOrdinals.FieldfldSupplierCode), Nothing, CType(drReader(oOrdinals.FieldfldSupplierCode), String))
        If oOrdinals.FieldProductSuppliersOrder > -1 Then m_intProductSuppliersOrder = If(drReader.IsDBNull(oOrdinals.FieldProductSuppliersOrder), New Nullable(Of Integer), CType(drReader(oOrdinals.FieldProductSuppliersOrder), Integer))
        If oOrdinals.FieldProductSuppliersCode > -1 Then m_strProductSuppliersCode = If(drReader.IsDBNull(oOrdinals.FieldProductSuppliersCode), Nothing, CType(drReader(oOrdinals.FieldProductSuppliersCode), String))
        If oOrdinals.FieldProductSuppliersIsActive > -1 Then m_blnProductSuppliersIsActive = If(drReader.IsDBNull(oOrdinals.FieldProductSuppliersIsActive), New Nullable(Of Boolean), CType(drReader(oOrdinals.FieldProductSuppliersIsActive), Boolean))
    End Sub
#End Region

#Region "Helper Classes"

    Public NotInheritable Class Ordinals
        Public FieldProductSuppliersID As Integer
        Public FieldfldProductCode As Integer
        Public FieldfldSupplierCode As Integer
        Public FieldProductSuppliersOrder As Integer
        Public FieldProductSuppliersCode As Integer
        Public FieldProductSuppliersIsActive As Integer

        Public Sub New(drReader As SqlDataReader, Optional strFieldPrefix As String = Nothing)
            Dim lstFields As New List(Of String)
            For intField As Integer = 0 To drReader.FieldCount - 1
                lstFields.Add(drReader.GetName(intField).ToLower())
            Next
            Me.FieldProductSuppliersID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "ProductSuppliersID").ToLower())
            Me.FieldfldProductCode = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductCode").ToLower())
            Me.FieldfldSupplierCode = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSupplierCode").ToLower())
            Me.FieldProductSuppliersOrder = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "ProductSuppliersOrder").ToLower())
            Me.FieldProductSuppliersCode = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "ProductSuppliersCode").ToLower())
            Me.FieldProductSuppliersIsActive = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "ProductSuppliersIsActive").ToLower())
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
        scCommand.Parameters(0).Value = m_gProductSuppliersID
        scCommand.Parameters(1).Value = If(m_strfldProductCode, DBNull.Value)
        scCommand.Parameters(2).Value = If(m_strfldSupplierCode, DBNull.Value)
        scCommand.Parameters(3).Value = If(m_intProductSuppliersOrder.HasValue, CType(m_intProductSuppliersOrder.Value, Object), DBNull.Value)
        scCommand.Parameters(4).Value = If(m_strProductSuppliersCode, DBNull.Value)
        scCommand.Parameters(5).Value = If(m_blnProductSuppliersIsActive.HasValue, CType(m_blnProductSuppliersIsActive.Value, Object), DBNull.Value)
    End Sub

    Protected Sub SetParamsUpdate(scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_gProductSuppliersID
        scCommand.Parameters(1).Value = If(m_strfldProductCode, DBNull.Value)
        scCommand.Parameters(2).Value = If(m_strfldSupplierCode, DBNull.Value)
        scCommand.Parameters(3).Value = If(m_intProductSuppliersOrder.HasValue, CType(m_intProductSuppliersOrder.Value, Object), DBNull.Value)
        scCommand.Parameters(4).Value = If(m_strProductSuppliersCode, DBNull.Value)
        scCommand.Parameters(5).Value = If(m_blnProductSuppliersIsActive.HasValue, CType(m_blnProductSuppliersIsActive.Value, Object), DBNull.Value)
    End Sub

    Protected Sub SetRowMerge(drRow As DataRow)
        drRow(0) = m_gProductSuppliersID
        drRow(1) = If(m_strfldProductCode, DBNull.Value)
        drRow(2) = If(m_strfldSupplierCode, DBNull.Value)
        drRow(3) = If(m_intProductSuppliersOrder.HasValue, CType(m_intProductSuppliersOrder.Value, Object), DBNull.Value)
        drRow(4) = If(m_strProductSuppliersCode, DBNull.Value)
        drRow(5) = If(m_blnProductSuppliersIsActive.HasValue, CType(m_blnProductSuppliersIsActive.Value, Object), DBNull.Value)
        drRow(6) = m_blnIsDirty
    End Sub
#End Region

#Region "Loaders"

    Public Shared Function LoadAll(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsProductSupplier)
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    Public Shared Function LoadByID(gProductSuppliersID As Guid, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As DbPcsProductSupplier
        Using scCommand As SqlCommand = CreateSelect(New String() {"[ProductSuppliersID] = @ProductSuppliersID"}, New SqlParameter() {CreateParam("@ProductSuppliersID", SqlDbType.UniqueIdentifier, gProductSuppliersID)}, Nothing, scConnection, stTransaction)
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
    Public Shared Function Save(lstRecords As List(Of DbPcsProductSupplier), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Changes
        Dim llstRecords As New LinkedList(Of DbPcsProductSupplier)
        For Each oRecord As DbPcsProductSupplier In lstRecords
            If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then llstRecords.AddLast(oRecord)
        Next
        Return BulkMerge(llstRecords.ToArray(), True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Creates #Source, uploads the records, merges them, then drops #Source. Inside a caller's
    ''' transaction the drop is skipped after a failure, which the rollback undoes.
    ''' </summary>
    Protected Shared Function BulkMerge(atRecords As DbPcsProductSupplier(), blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As Changes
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

        For Each oRecord As DbPcsProductSupplier In atRecords
            oRecord.m_blnIsNew = False
            oRecord.m_blnIsDirty = False
        Next
        Return oChanges
    End Function

    Protected Shared Function ProcessMerge(atRecords As DbPcsProductSupplier(), scMerge As SqlCommand) As Changes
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

    Protected Shared Sub UploadMergeRecordsToTemp(atRecords As DbPcsProductSupplier(), scConnection As SqlConnection, stTransaction As SqlTransaction)
        Using dt As DataTable = CreateBulkMergeTable()
            Dim drRow As DataRow
            For Each oRecord As DbPcsProductSupplier In atRecords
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
        Const strSQL As String = "CREATE TABLE [#Source] ([ProductSuppliersID] UNIQUEIDENTIFIER, [fldProductCode] NVARCHAR(MAX), [fldSupplierCode] NVARCHAR(MAX), [ProductSuppliersOrder] INT, [ProductSuppliersCode] NVARCHAR(MAX), [ProductSuppliersIsActive] BIT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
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
        Dim dt As New DataTable("ProductSuppliers")
        dt.Columns.Add("ProductSuppliersID", GetType(Guid))
        dt.Columns.Add("fldProductCode", GetType(String))
        dt.Columns.Add("fldSupplierCode", GetType(String))
        dt.Columns.Add("ProductSuppliersOrder", GetType(Integer))
        dt.Columns.Add("ProductSuppliersCode", GetType(String))
        dt.Columns.Add("ProductSuppliersIsActive", GetType(Boolean))
        dt.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        Return dt
    End Function
#End Region

#Region "Data access helper functions"

    Protected Shared Function LoadFromCommand(scCommand As SqlCommand) As DbPcsProductSupplier
        Dim oRecord As DbPcsProductSupplier = Nothing
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                If drReader.Read() Then oRecord = New DbPcsProductSupplier(drReader)
            Finally
                drReader.Close()
            End Try
        End Using
        Return oRecord
    End Function

    Protected Shared Function LoadFromCommandList(scCommand As SqlCommand) As List(Of DbPcsProductSupplier)
        Dim lstRecords As New List(Of DbPcsProductSupplier)
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                While drReader.Read()
                    lstRecords.Add(New DbPcsProductSupplier(drReader))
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
        strSQL &= String.Join(", ", EscapedSelectFields) & vbCrLf & "FROM [ProductSuppliers]"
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
        Const strSQL As String = "INSERT INTO [ProductSuppliers] ([ProductSuppliersID], [fldProductCode], [fldSupplierCode], [ProductSuppliersOrder], [ProductSuppliersCode], [ProductSuppliersIsActive])" & vbCrLf & "VALUES (@ProductSuppliersID, @fldProductCode, @fldSupplierCode, @ProductSuppliersOrder, @ProductSuppliersCode, @ProductSuppliersIsActive)"
        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@ProductSuppliersID", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@fldProductCode", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@fldSupplierCode", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@ProductSuppliersOrder", SqlDbType.Int)
        scCommand.Parameters.Add("@ProductSuppliersCode", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@ProductSuppliersIsActive", SqlDbType.Bit)
        Return scCommand
    End Function

    Protected Shared Function CreateUpdate(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Const strSQL As String = "UPDATE [ProductSuppliers]" & vbCrLf & "SET [fldProductCode] = @fldProductCode, [fldSupplierCode] = @fldSupplierCode, [ProductSuppliersOrder] = @ProductSuppliersOrder, [ProductSuppliersCode] = @ProductSuppliersCode, [ProductSuppliersIsActive] = @ProductSuppliersIsActive" & vbCrLf & "WHERE ([ProductSuppliersID] = @ProductSuppliersID)"
        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@ProductSuppliersID", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@fldProductCode", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@fldSupplierCode", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@ProductSuppliersOrder", SqlDbType.Int)
        scCommand.Parameters.Add("@ProductSuppliersCode", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@ProductSuppliersIsActive", SqlDbType.Bit)
        Return scCommand
    End Function

    ''' <summary>
    ''' Rows pair on the key. A matched row is updated only when its __MODIFIED__ flag is set, and
    ''' with delete on, every row missing from #Source is removed.
    ''' </summary>
    Protected Shared Function CreateBulkMerge(blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbCrLf
        strSQL &= "MERGE INTO [ProductSuppliers] AS d" & vbCrLf & "USING [#Source] AS s" & vbCrLf & "ON (d.[ProductSuppliersID] = s.[ProductSuppliersID])" & vbCrLf
        If blnInsert Then
            strSQL &= "WHEN NOT MATCHED BY TARGET" & vbCrLf & "    THEN INSERT ([ProductSuppliersID], [fldProductCode], [fldSupplierCode], [ProductSuppliersOrder], [ProductSuppliersCode], [ProductSuppliersIsActive])" & vbCrLf & "    VALUES (s.[ProductSuppliersID], s.[fldProductCode], s.[fldSupplierCode], s.[ProductSuppliersOrder], s.[ProductSuppliersCode], s.[ProductSuppliersIsActive])" & vbCrLf
        End If
        If blnDelete Then
            strSQL &= "WHEN NOT MATCHED BY SOURCE" & vbCrLf & "    THEN DELETE" & vbCrLf
        End If
        If blnUpdate Then
            strSQL &= "WHEN MATCHED AND [" & BULK_MERGE_MODIFIED_FLAG_FIELD & "] = 1" & vbCrLf & "    THEN UPDATE SET d.[fldProductCode] = s.[fldProductCode], d.[fldSupplierCode] = s.[fldSupplierCode], d.[ProductSuppliersOrder] = s.[ProductSuppliersOrder], d.[ProductSuppliersCode] = s.[ProductSuppliersCode], d.[ProductSuppliersIsActive] = s.[ProductSuppliersIsActive]" & vbCrLf
        End If
        strSQL &= "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbCrLf
        strSQL &= "SELECT * FROM @Output"
        Return New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
    End Function
#End Region

#Region "Selector Methods"
    Public Shared Function LoadAllActive(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsProductSupplier)
        Using scCommand As SqlCommand = CreateSelect(New String() {"[ProductSuppliersIsActive] = 1"}, Nothing, New String() {"[ProductSuppliersOrder] ASC"}, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function
#End Region

End Class
