Imports System.Data.SqlClient
Imports System.ComponentModel

''' <summary>
''' One row of [ProductAdditional]. New objects are new, loaded ones are clean, and every setter but the
''' key's marks the record dirty. The shared Save moves a list through the temp table #Source.
''' </summary>
Public Class DbPcsProductAdditional
    Implements INotifyPropertyChanged

    Public Const SQLTIMEOUT As Integer = 30
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

#Region "Fields"
    Private m_gProductAdditionalID As Guid
    Private m_dtProductLogDateTime As Nullable(Of Date)
    Private m_strProductCode As String
    Private m_decFreightCost As Nullable(Of Decimal)
    Private m_intProductCoOLPercentage As Nullable(Of Integer)
    Private m_strProductCoOLDescription As String
    Private m_blnProductCoOLLogo As Nullable(Of Boolean)
    Private m_strProductAdditionalLabelName1 As String
    Private m_strProductAdditionalLabelName2 As String
    Private m_dtProductCreated As Nullable(Of Date)
    Private m_decVehicleID As Nullable(Of Decimal)
    Private m_blnProductTraceble As Nullable(Of Boolean)

    Private m_blnIsNew As Boolean
    Private m_blnIsDirty As Boolean

    Public Shared ReadOnly EscapedSelectFields As String() = New String() {"[ProductAdditionalID]", "[ProductLogDateTime]", "[ProductCode]", "[FreightCost]", "[ProductCoOLPercentage]", "[ProductCoOLDescription]", "[ProductCoOLLogo]", "[ProductAdditionalLabelName1]", "[ProductAdditionalLabelName2]", "[ProductCreated]", "[VehicleID]", "[ProductTraceble]"}
#End Region

#Region "Properties"

    Public Property ProductAdditionalID As Guid
        Get
            Return m_gProductAdditionalID
        End Get
        Set(value As Guid)
            If Object.Equals(m_gProductAdditionalID, value) Then Return
            m_gProductAdditionalID = value
            RaisePropertyChanged("ProductAdditionalID")
        End Set
    End Property

    Public Property ProductLogDateTime As Nullable(Of Date)
        Get
            Return m_dtProductLogDateTime
        End Get
        Set(value As Nullable(Of Date))
            If Object.Equals(m_dtProductLogDateTime, value) Then Return
            m_dtProductLogDateTime = value
            m_blnIsDirty = True
            RaisePropertyChanged("ProductLogDateTime")
        End Set
    End Property

    Public Property ProductCode As String
        Get
            Return m_strProductCode
        End Get
        Set(value As String)
            If Object.Equals(m_strProductCode, value) Then Return
            m_strProductCode = value
            m_blnIsDirty = True
            RaisePropertyChanged("ProductCode")
        End Set
    End Property

    Public Property FreightCost As Nullable(Of Decimal)
        Get
            Return m_decFreightCost
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decFreightCost, value) Then Return
            m_decFreightCost = value
            m_blnIsDirty = True
            RaisePropertyChanged("FreightCost")
        End Set
    End Property

    Public Property ProductCoOLPercentage As Nullable(Of Integer)
        Get
            Return m_intProductCoOLPercentage
        End Get
        Set(value As Nullable(Of Integer))
            If Object.Equals(m_intProductCoOLPercentage, value) Then Return
            m_intProductCoOLPercentage = value
            m_blnIsDirty = True
            RaisePropertyChanged("ProductCoOLPercentage")
        End Set
    End Property

    Public Property ProductCoOLDescription As String
        Get
            Return m_strProductCoOLDescription
        End Get
        Set(value As String)
            If Object.Equals(m_strProductCoOLDescription, value) Then Return
            m_strProductCoOLDescription = value
            m_blnIsDirty = True
            RaisePropertyChanged("ProductCoOLDescription")
        End Set
    End Property

    Public Property ProductCoOLLogo As Nullable(Of Boolean)
        Get
            Return m_blnProductCoOLLogo
        End Get
        Set(value As Nullable(Of Boolean))
            If Object.Equals(m_blnProductCoOLLogo, value) Then Return
            m_blnProductCoOLLogo = value
            m_blnIsDirty = True
            RaisePropertyChanged("ProductCoOLLogo")
        End Set
    End Property

    Public Property ProductAdditionalLabelName1 As String
        Get
            Return m_strProductAdditionalLabelName1
        End Get
        Set(value As String)
            If Object.Equals(m_strProductAdditionalLabelName1, value) Then Return
            m_strProductAdditionalLabelName1 = value
            m_blnIsDirty = True
            RaisePropertyChanged("ProductAdditionalLabelName1")
        End Set
    End Property

    Public Property ProductAdditionalLabelName2 As String
        Get
            Return m_strProductAdditionalLabelName2
        End Get
        Set(value As String)
            If Object.Equals(m_strProductAdditionalLabelName2, value) Then Return
            m_strProductAdditionalLabelName2 = value
            m_blnIsDirty = True
            RaisePropertyChanged("ProductAdditionalLabelName2")
        End Set
    End Property

    Public Property ProductCreated As Nullable(Of Date)
        Get
            Return m_dtProductCreated
        End Get
        Set(value As Nullable(Of Date))
            If Object.Equals(m_dtProductCreated, value) Then Return
            m_dtProductCreated = value
            m_blnIsDirty = True
            RaisePropertyChanged("ProductCreated")
        End Set
    End Property

    Public Property VehicleID As Nullable(Of Decimal)
        Get
            Return m_decVehicleID
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decVehicleID, value) Then Return
            m_decVehicleID = value
            m_blnIsDirty = True
            RaisePropertyChanged("VehicleID")
        End Set
    End Property

    Public Property ProductTraceble As Nullable(Of Boolean)
        Get
            Return m_blnProductTraceble
        End Get
        Set(value As Nullable(Of Boolean))
            If Object.Equals(m_blnProductTraceble, value) Then Return
            m_blnProductTraceble = value
            m_blnIsDirty = True
            RaisePropertyChanged("ProductTraceble")
        End Set
    End Property
#End Region

#Region "Constructors"

    Public Sub New()
        m_gProductAdditionalID = Guid.NewGuid()
        m_blnIsNew = True
    End Sub

    ''' <summary>
    ''' Reads by position, in the order of EscapedSelectFields.
    ''' </summary>
    Protected Sub New(drReader As SqlDataReader)
        m_gProductAdditionalID = CType(drReader(0), Guid)
        m_dtProductLogDateTime = If(drReader.IsDBNull(1), New Nullable(Of Date), CType(drReader(1), Date))
        m_strProductCode = If(drReader.IsDBNull(2), Nothing, CType(drReader(2), String))
        m_decFreightCost = If(drReader.IsDBNull(3), New Nullable(Of Decimal), CType(drReader(3), Decimal))
        m_intProductCoOLPercentage = If(drReader.IsDBNull(4), New Nullable(Of Integer), CType(drReader(4), Integer))
        m_strProductCoOLDescription = If(drReader.IsDBNull(5), Nothing, CType(drReader(5), String))
        m_blnProductCoOLLogo = If(drReader.IsDBNull(6), New Nullable(Of Boolean), CType(drReader(6), Boolean))
        m_strProductAdditionalLabelName1 = If(drReader.IsDBNull(7), Nothing, CType(drReader(7), String))
        m_strProductAdditionalLabelName2 = If(drReader.IsDBNull(8), Nothing, CType(drReader(8), String))
        m_dtProductCreated = If(drReader.IsDBNull(9), New Nullable(Of Date), CType(drReader(9), Date))
        m_decVehicleID = If(drReader.IsDBNull(10), New Nullable(Of Decimal), CType(drReader(10), Decimal))
        m_blnProductTraceble = If(drReader.IsDBNull(11), New Nullable(Of Boolean), CType(drReader(11), Boolean))
    End Sub

    ''' <summary>
    ''' A column whose ordinal is -1 is skipped and keeps its default.
    ''' </summary>
    Public Sub New(drReader As SqlDataReader, oOrdinals As Ordinals)
        If oOrdinals.FieldProductAdditionalID > -1 Then m_gProductAdditionalID = CType(drReader(oOrdinals.FieldProductAdditionalID), Guid)
        If oOrdinals.FieldProductLogDateTime > -1 Then m_dtProductLogDateTime = If(drReader.IsDBNull(oOrdinals.FieldProductLogDateTime), New Nullable(Of Date), CType(drReader(oOrdinals.FieldProductLogDateTime), Date))
        If oOrdinals.FieldProductCode > -1 Then m_strProductCode = If(drReader.IsDBNull(oOrdinals.FieldProductCode), Nothing, CType(drReader(oOrdinals.FieldProductCode), String))
        If oOrdinals.FieldFreightCost > -1 Then m_decFreightCost = If(drReader.IsDBNull(oOrdinals.FieldFreightCost), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldFreightCost), Decimal))
        If oOrdinals.FieldProductCoOLPercentage > -1 Then m_intProductCoOLPercentage = If(drReader.IsDBNull(oOrdinals.FieldProductCoOLPercentage), New Nullable(Of Integer), CType(drReader(oOrdinals.FieldProductCoOLPercentage), Integer))
        If oOrdinals.FieldProductCoOLDescription > -1 Then m_strProductCoOLDescription = If(drReader.IsDBNull(oOrdinals.FieldProductCoOLDescription), Nothing, CType(drReader(oOrdinals.FieldProductCoOLDescription), String))
        If oOrdinals.FieldProductCoOLLogo > -1 Then m_blnProductCoOLLogo = If(drReader.IsDBNull(oOrdinals.FieldProductCoOLLogo), New Nullable(Of Boolean), CType(drReader(oOrdinals.FieldProductCoOLLogo), Boolean))
        If oOrdinals.FieldProductAdditionalLabelName1 > -1 Then m_strProductAdditionalLabelName1 = If(drReader.IsDBNull(oOrdinals.FieldProductAdditionalLabelName1), Nothing, CType(drReader(oOrdinals.FieldProductAdditionalLabelName1), String))
        If oOrdinals.FieldProductAdditionalLabelName2 > -1 Then m_strProductAdditionalLabelName2 = If(drReader.IsDBNull(oOrdinals.FieldProductAdditionalLabelName2), Nothing, CType(drReader(oOrdinals.FieldProductAdditionalLabelName2), String))
        If oOrdinals.FieldProductCreated > -1 Then m_dtProductCreated = If(drReader.IsDBNull(oOrdinals.FieldProductCreated), New Nullable(Of Date), CType(drReader(oOrdinals.FieldProductCreated), Date))
        If oOrdinals.FieldVehicleID > -1 Then m_decVehicleID = If(drReader.IsDBNull(oOrdinals.FieldVehicleID), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldVehicleID), Decimal))
        If oOrdinals.FieldProductTraceble > -1 Then m_blnProductTraceble = If(drReader.IsDBNull(oOrdinals.FieldProductTraceble), New Nullable(Of Boolean), CType(drReader(oOrdinals.FieldProductTraceble), Boolean))
    End Sub
#End Region

#Region "Helper Classes"

    Public NotInheritable Class Ordinals
        Public FieldProductAdditionalID As Integer
        Public FieldProductLogDateTime As Integer
        Public FieldProductCode As Integer
        Public FieldFreightCost As Integer
        Public FieldProductCoOLPercentage As Integer
        Public FieldProductCoOLDescription As Integer
        Public FieldProductCoOLLogo As Integer
        Public FieldProductAdditionalLabelName1 As Integer
        Public FieldProductAdditionalLabelName2 As Integer
        Public FieldProductCreated As Integer
        Public FieldVehicleID As Integer
        Public FieldProductTraceble As Integer

        Public Sub New(drReader As SqlDataReader, Optional strFieldPrefix As String = Nothing)
            Dim lstFields As New List(Of String)
            For intField As Integer = 0 To drReader.FieldCount - 1
                lstFields.Add(drReader.GetName(intField).ToLower())
            Next
            Me.FieldProductAdditionalID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "ProductAdditionalID").ToLower())
            Me.FieldProductLogDateTime = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "ProductLogDateTime").ToLower())
            Me.FieldProductCode = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "ProductCode").ToLower())
            Me.FieldFreightCost = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "FreightCost").ToLower())
            Me.FieldProductCoOLPercentage = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "ProductCoOLPercentage").ToLower())
            Me.FieldProductCoOLDescription = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "ProductCoOLDescription").ToLower())
            Me.FieldProductCoOLLogo = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "ProductCoOLLogo").ToLower())
            Me.FieldProductAdditionalLabelName1 = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "ProductAdditionalLabelName1").ToLower())
            Me.FieldProductAdditionalLabelName2 = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "ProductAdditionalLabelName2").ToLower())
            Me.FieldProductCreated = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "ProductCreated").ToLower())
            Me.FieldVehicleID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "VehicleID").ToLower())
            Me.FieldProductTraceble = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "ProductTraceble").ToLower())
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
        scCommand.Parameters(0).Value = m_gProductAdditionalID
        scCommand.Parameters(1).Value = If(m_dtProductLogDateTime.HasValue, CType(m_dtProductLogDateTime.Value, Object), DBNull.Value)
        scCommand.Parameters(2).Value = If(m_strProductCode, DBNull.Value)
        scCommand.Parameters(3).Value = If(m_decFreightCost.HasValue, CType(m_decFreightCost.Value, Object), DBNull.Value)
        scCommand.Parameters(4).Value = If(m_intProductCoOLPercentage.HasValue, CType(m_intProductCoOLPercentage.Value, Object), DBNull.Value)
        scCommand.Parameters(5).Value = If(m_strProductCoOLDescription, DBNull.Value)
        scCommand.Parameters(6).Value = If(m_blnProductCoOLLogo.HasValue, CType(m_blnProductCoOLLogo.Value, Object), DBNull.Value)
        scCommand.Parameters(7).Value = If(m_strProductAdditionalLabelName1, DBNull.Value)
        scCommand.Parameters(8).Value = If(m_strProductAdditionalLabelName2, DBNull.Value)
        scCommand.Parameters(9).Value = If(m_dtProductCreated.HasValue, CType(m_dtProductCreated.Value, Object), DBNull.Value)
        scCommand.Parameters(10).Value = If(m_decVehicleID.HasValue, CType(m_decVehicleID.Value, Object), DBNull.Value)
        scCommand.Parameters(11).Value = If(m_blnProductTraceble.HasValue, CType(m_blnProductTraceble.Value, Object), DBNull.Value)
    End Sub

    Protected Sub SetParamsUpdate(scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_gProductAdditionalID
        scCommand.Parameters(1).Value = If(m_dtProductLogDateTime.HasValue, CType(m_dtProductLogDateTime.Value, Object), DBNull.Value)
        scCommand.Parameters(2).Value = If(m_strProductCode, DBNull.Value)
        scCommand.Parameters(3).Value = If(m_decFreightCost.HasValue, CType(m_decFreightCost.Value, Object), DBNull.Value)
        scCommand.Parameters(4).Value = If(m_intProductCoOLPercentage.HasValue, CType(m_intProductCoOLPercentage.Value, Object), DBNull.Value)
        scCommand.Parameters(5).Value = If(m_strProductCoOLDescription, DBNull.Value)
        scCommand.Parameters(6).Value = If(m_blnProductCoOLLogo.HasValue, CType(m_blnProductCoOLLogo.Value, Object), DBNull.Value)
        scCommand.Parameters(7).Value = If(m_strProductAdditionalLabelName1, DBNull.Value)
        scCommand.Parameters(8).Value = If(m_strProductAdditionalLabelName2, DBNull.Value)
        scCommand.Parameters(9).Value = If(m_dtProductCreated.HasValue, CType(m_dtProductCreated.Value, Object), DBNull.Value)
        scCommand.Parameters(10).Value = If(m_decVehicleID.HasValue, CType(m_decVehicleID.Value, Object), DBNull.Value)
        scCommand.Parameters(11).Value = If(m_blnProductTraceble.HasValue, CType(m_blnProductTraceble.Value, Object), DBNull.Value)
    End Sub

    Protected Sub SetRowMerge(drRow As DataRow)
        drRow(0) = m_gProductAdditionalID
        drRow(1) = If(m_dtProductLogDateTime.HasValue, CType(m_dtProductLogDateTime.Value, Object), DBNull.Value)
        drRow(2) = If(m_strProductCode, DBNull.Value)
        drRow(3) = If(m_decFreightCost.HasValue, CType(m_decFreightCost.Value, Object), DBNull.Value)
        drRow(4) = If(m_intProductCoOLPercentage.HasValue, CType(m_intProductCoOLPercentage.Value, Object), DBNull.Value)
        drRow(5) = If(m_strProductCoOLDescription, DBNull.Value)
        drRow(6) = If(m_blnProductCoOLLogo.HasValue, CType(m_blnProductCoOLLogo.Value, Object), DBNull.Value)
        drRow(7) = If(m_strProductAdditionalLabelName1, DBNull.Value)
        drRow(8) = If(m_strProductAdditionalLabelName2, DBNull.Value)
        drRow(9) = If(m_dtProductCreated.HasValue, CType(m_dtProductCreated.Value, Object), DBNull.Value)
        drRow(10) = If(m_decVehicleID.HasValue, CType(m_decVehicleID.Value, Object), DBNull.Value)
        drRow(11) = If(m_blnProductTraceble.HasValue, CType(m_blnProductTraceble.Value, Object), DBNull.Value)
        drRow(12) = m_blnIsDirty
    End Sub
#End Region

#Region "Loaders"

    Public Shared Function LoadAll(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsProductAdditional)
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    Public Shared Function LoadByID(gProductAdditionalID As Guid, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As DbPcsProductAdditional
        Using scCommand As SqlCommand = CreateSelect(New String() {"[ProductAdditionalID] = @ProductAdditionalID"}, New SqlParameter() {CreateParam("@ProductAdditionalID", SqlDbType.UniqueIdentifier, gProductAdditionalID)}, Nothing, scConnection, stTransaction)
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
    Public Shared Function Save(lstRecords As List(Of DbPcsProductAdditional), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Changes
        Dim llstRecords As New LinkedList(Of DbPcsProductAdditional)
        For Each oRecord As DbPcsProductAdditional In lstRecords
            If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then llstRecords.AddLast(oRecord)
        Next
        Return BulkMerge(llstRecords.ToArray(), True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Creates #Source, uploads the records, merges them, then drops #Source. Inside a caller's
    ''' transaction the drop is skipped after a failure, which the rollback undoes.
    ''' </summary>
    Protected Shared Function BulkMerge(atRecords As DbPcsProductAdditional(), blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As Changes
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

        For Each oRecord As DbPcsProductAdditional In atRecords
            oRecord.m_blnIsNew = False
            oRecord.m_blnIsDirty = False
        Next
        Return oChanges
    End Function

    Protected Shared Function ProcessMerge(atRecords As DbPcsProductAdditional(), scMerge As SqlCommand) As Changes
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

    Protected Shared Sub UploadMergeRecordsToTemp(atRecords As DbPcsProductAdditional(), scConnection As SqlConnection, stTransaction As SqlTransaction)
        Using dt As DataTable = CreateBulkMergeTable()
            Dim drRow As DataRow
            For Each oRecord As DbPcsProductAdditional In atRecords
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
        Const strSQL As String = "CREATE TABLE [#Source] ([ProductAdditionalID] UNIQUEIDENTIFIER, [ProductLogDateTime] DATETIME, [ProductCode] NVARCHAR(MAX), [FreightCost] DECIMAL(29, 9), [ProductCoOLPercentage] INT, [ProductCoOLDescription] NVARCHAR(MAX), [ProductCoOLLogo] BIT, [ProductAdditionalLabelName1] NVARCHAR(MAX), [ProductAdditionalLabelName2] NVARCHAR(MAX), [ProductCreated] DATETIME, [VehicleID] DECIMAL(29, 9), [ProductTraceble] BIT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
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
        Dim dt As New DataTable("ProductAdditional")
        dt.Columns.Add("ProductAdditionalID", GetType(Guid))
        dt.Columns.Add("ProductLogDateTime", GetType(Date))
        dt.Columns.Add("ProductCode", GetType(String))
        dt.Columns.Add("FreightCost", GetType(Decimal))
        dt.Columns.Add("ProductCoOLPercentage", GetType(Integer))
        dt.Columns.Add("ProductCoOLDescription", GetType(String))
        dt.Columns.Add("ProductCoOLLogo", GetType(Boolean))
        dt.Columns.Add("ProductAdditionalLabelName1", GetType(String))
        dt.Columns.Add("ProductAdditionalLabelName2", GetType(String))
        dt.Columns.Add("ProductCreated", GetType(Date))
        dt.Columns.Add("VehicleID", GetType(Decimal))
        dt.Columns.Add("ProductTraceble", GetType(Boolean))
        dt.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        Return dt
    End Function
#End Region

#Region "Data access helper functions"

    Protected Shared Function LoadFromCommand(scCommand As SqlCommand) As DbPcsProductAdditional
        Dim oRecord As DbPcsProductAdditional = Nothing
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                If drReader.Read() Then oRecord = New DbPcsProductAdditional(drReader)
            Finally
                drReader.Close()
            End Try
        End Using
        Return oRecord
    End Function

    Protected Shared Function LoadFromCommandList(scCommand As SqlCommand) As List(Of DbPcsProductAdditional)
        Dim lstRecords As New List(Of DbPcsProductAdditional)
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                While drReader.Read()
                    lstRecords.Add(New DbPcsProductAdditional(drReader))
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
        strSQL &= String.Join(", ", EscapedSelectFields) & vbCrLf & "FROM [ProductAdditional]"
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
        Const strSQL As String = "INSERT INTO [ProductAdditional] ([ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID], [ProductTraceble])" & vbCrLf & "VALUES (@ProductAdditionalID, @ProductLogDateTime, @ProductCode, @FreightCost, @ProductCoOLPercentage, @ProductCoOLDescription, @ProductCoOLLogo, @ProductAdditionalLabelName1, @ProductAdditionalLabelName2, @ProductCreated, @VehicleID, @ProductTraceble)"
        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@ProductAdditionalID", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@ProductLogDateTime", SqlDbType.DateTime)
        scCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@FreightCost", SqlDbType.Decimal)
        scCommand.Parameters.Add("@ProductCoOLPercentage", SqlDbType.Int)
        scCommand.Parameters.Add("@ProductCoOLDescription", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@ProductCoOLLogo", SqlDbType.Bit)
        scCommand.Parameters.Add("@ProductAdditionalLabelName1", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@ProductAdditionalLabelName2", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@ProductCreated", SqlDbType.DateTime)
        scCommand.Parameters.Add("@VehicleID", SqlDbType.Decimal)
        scCommand.Parameters.Add("@ProductTraceble", SqlDbType.Bit)
        Return scCommand
    End Function

    Protected Shared Function CreateUpdate(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Const strSQL As String = "UPDATE [ProductAdditional]" & vbCrLf & "SET [ProductLogDateTime] = @ProductLogDateTime, [ProductCode] = @ProductCode, [FreightCost] = @FreightCost, [ProductCoOLPercentage] = @ProductCoOLPercentage, [ProductCoOLDescription] = @ProductCoOLDescription, [ProductCoOLLogo] = @ProductCoOLLogo, [ProductAdditionalLabelName1] = @ProductAdditionalLabelName1, [ProductAdditionalLabelName2] = @ProductAdditionalLabelName2, [ProductCreated] = @ProductCreated, [VehicleID] = @VehicleID, [ProductTraceble] = @ProductTraceble" & vbCrLf & "WHERE ([ProductAdditionalID] = @ProductAdditionalID)"
        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@ProductAdditionalID", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@ProductLogDateTime", SqlDbType.DateTime)
        scCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@FreightCost", SqlDbType.Decimal)
        scCommand.Parameters.Add("@ProductCoOLPercentage", SqlDbType.Int)
        scCommand.Parameters.Add("@ProductCoOLDescription", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@ProductCoOLLogo", SqlDbType.Bit)
        scCommand.Parameters.Add("@ProductAdditionalLabelName1", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@ProductAdditionalLabelName2", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@ProductCreated", SqlDbType.DateTime)
        scCommand.Parameters.Add("@VehicleID", SqlDbType.Decimal)
        scCommand.Parameters.Add("@ProductTraceble", SqlDbType.Bit)
        Return scCommand
    End Function

    ''' <summary>
    ''' Rows pair on the key. A matched row is updated only when its __MODIFIED__ flag is set, and
    ''' with delete on, every row missing from #Source is removed.
    ''' </summary>
    Protected Shared Function CreateBulkMerge(blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbCrLf
        strSQL &= "MERGE INTO [ProductAdditional] AS d" & vbCrLf & "USING [#Source] AS s" & vbCrLf & "ON (d.[ProductAdditionalID] = s.[ProductAdditionalID])" & vbCrLf
        If blnInsert Then
            strSQL &= "WHEN NOT MATCHED BY TARGET" & vbCrLf & "    THEN INSERT ([ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID], [ProductTraceble])" & vbCrLf & "    VALUES (s.[ProductAdditionalID], s.[ProductLogDateTime], s.[ProductCode], s.[FreightCost], s.[ProductCoOLPercentage], s.[ProductCoOLDescription], s.[ProductCoOLLogo], s.[ProductAdditionalLabelName1], s.[ProductAdditionalLabelName2], s.[ProductCreated], s.[VehicleID], s.[ProductTraceble])" & vbCrLf
        End If
        If blnDelete Then
            strSQL &= "WHEN NOT MATCHED BY SOURCE" & vbCrLf & "    THEN DELETE" & vbCrLf
        End If
        If blnUpdate Then
            strSQL &= "WHEN MATCHED AND [" & BULK_MERGE_MODIFIED_FLAG_FIELD & "] = 1" & vbCrLf & "    THEN UPDATE SET d.[ProductLogDateTime] = s.[ProductLogDateTime], d.[ProductCode] = s.[ProductCode], d.[FreightCost] = s.[FreightCost], d.[ProductCoOLPercentage] = s.[ProductCoOLPercentage], d.[ProductCoOLDescription] = s.[ProductCoOLDescription], d.[ProductCoOLLogo] = s.[ProductCoOLLogo], d.[ProductAdditionalLabelName1] = s.[ProductAdditionalLabelName1], d.[ProductAdditionalLabelName2] = s.[ProductAdditionalLabelName2], d.[ProductCreated] = s.[ProductCreated], d.[VehicleID] = s.[VehicleID], d.[ProductTraceble] = s.[ProductTraceble]" & vbCrLf
        End If
        strSQL &= "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbCrLf
        strSQL &= "SELECT * FROM @Output"
        Return New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
    End Function
#End Region

End Class
