Imports System.Data.SqlClient
Imports System.ComponentModel

''' <summary>
''' One row of [ProductCategory]. New objects are new, loaded ones are clean, and every setter but the
''' key's marks the record dirty. The shared Save moves a list through the temp table #Source.
''' </summary>
Public Class DbPcsProductCategory
    Implements INotifyPropertyChanged

    Public Const SQLTIMEOUT As Integer = 30
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

#Region "Fields"
    Private m_lngfldProductCategoryID As Long
    Private m_strfldProductCategoryDescription As String
    Private m_blnfldProductCategoryActive As Boolean
    Private m_strProductCategoryForeColor As String
    Private m_strProductCategoryBackColor As String
    Private m_intProductCategorySortOrder As Nullable(Of Integer)
    Private m_strProductCategoryDescription As String
    Private m_decProductID As Nullable(Of Decimal)
    Private m_blnProductCategoryActive As Nullable(Of Boolean)
    Private m_intfldProductCategoryGroup As Nullable(Of Integer)

    Private m_blnIsNew As Boolean
    Private m_blnIsDirty As Boolean

    Public Shared ReadOnly EscapedSelectFields As String() = New String() {"[fldProductCategoryID]", "[fldProductCategoryDescription]", "[fldProductCategoryActive]", "[ProductCategoryForeColor]", "[ProductCategoryBackColor]", "[ProductCategorySortOrder]", "[ProductCategoryDescription]", "[ProductID]", "[ProductCategoryActive]", "[fldProductCategoryGroup]"}
#End Region

#Region "Properties"

    Public Property fldProductCategoryID As Long
        Get
            Return m_lngfldProductCategoryID
        End Get
        Set(value As Long)
            If Object.Equals(m_lngfldProductCategoryID, value) Then Return
            m_lngfldProductCategoryID = value
            RaisePropertyChanged("fldProductCategoryID")
        End Set
    End Property

    Public Property fldProductCategoryDescription As String
        Get
            Return m_strfldProductCategoryDescription
        End Get
        Set(value As String)
            If Object.Equals(m_strfldProductCategoryDescription, value) Then Return
            m_strfldProductCategoryDescription = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductCategoryDescription")
        End Set
    End Property

    Public Property fldProductCategoryActive As Boolean
        Get
            Return m_blnfldProductCategoryActive
        End Get
        Set(value As Boolean)
            If Object.Equals(m_blnfldProductCategoryActive, value) Then Return
            m_blnfldProductCategoryActive = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductCategoryActive")
        End Set
    End Property

    Public Property ProductCategoryForeColor As String
        Get
            Return m_strProductCategoryForeColor
        End Get
        Set(value As String)
            If Object.Equals(m_strProductCategoryForeColor, value) Then Return
            m_strProductCategoryForeColor = value
            m_blnIsDirty = True
            RaisePropertyChanged("ProductCategoryForeColor")
        End Set
    End Property

    Public Property ProductCategoryBackColor As String
        Get
            Return m_strProductCategoryBackColor
        End Get
        Set(value As String)
            If Object.Equals(m_strProductCategoryBackColor, value) Then Return
            m_strProductCategoryBackColor = value
            m_blnIsDirty = True
            RaisePropertyChanged("ProductCategoryBackColor")
        End Set
    End Property

    Public Property ProductCategorySortOrder As Nullable(Of Integer)
        Get
            Return m_intProductCategorySortOrder
        End Get
        Set(value As Nullable(Of Integer))
            If Object.Equals(m_intProductCategorySortOrder, value) Then Return
            m_intProductCategorySortOrder = value
            m_blnIsDirty = True
            RaisePropertyChanged("ProductCategorySortOrder")
        End Set
    End Property

    Public Property ProductCategoryDescription As String
        Get
            Return m_strProductCategoryDescription
        End Get
        Set(value As String)
            If Object.Equals(m_strProductCategoryDescription, value) Then Return
            m_strProductCategoryDescription = value
            m_blnIsDirty = True
            RaisePropertyChanged("ProductCategoryDescription")
        End Set
    End Property

    Public Property ProductID As Nullable(Of Decimal)
        Get
            Return m_decProductID
        End Get
        Set(value As Nullable(Of Decimal))
            If Object.Equals(m_decProductID, value) Then Return
            m_decProductID = value
            m_blnIsDirty = True
            RaisePropertyChanged("ProductID")
        End Set
    End Property

    Public Property ProductCategoryActive As Nullable(Of Boolean)
        Get
            Return m_blnProductCategoryActive
        End Get
        Set(value As Nullable(Of Boolean))
            If Object.Equals(m_blnProductCategoryActive, value) Then Return
            m_blnProductCategoryActive = value
            m_blnIsDirty = True
            RaisePropertyChanged("ProductCategoryActive")
        End Set
    End Property

    Public Property fldProductCategoryGroup As Nullable(Of Integer)
        Get
            Return m_intfldProductCategoryGroup
        End Get
        Set(value As Nullable(Of Integer))
            If Object.Equals(m_intfldProductCategoryGroup, value) Then Return
            m_intfldProductCategoryGroup = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductCategoryGroup")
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
        m_lngfldProductCategoryID = CType(drReader(0), Long)
        m_strfldProductCategoryDescription = If(drReader.IsDBNull(1), Nothing, CType(drReader(1), String))
        m_blnfldProductCategoryActive = CType(drReader(2), Boolean)
        m_strProductCategoryForeColor = If(drReader.IsDBNull(3), Nothing, CType(drReader(3), String))
        m_strProductCategoryBackColor = If(drReader.IsDBNull(4), Nothing, CType(drReader(4), String))
        m_intProductCategorySortOrder = If(drReader.IsDBNull(5), New Nullable(Of Integer), CType(drReader(5), Integer))
        m_strProductCategoryDescription = If(drReader.IsDBNull(6), Nothing, CType(drReader(6), String))
        m_decProductID = If(drReader.IsDBNull(7), New Nullable(Of Decimal), CType(drReader(7), Decimal))
        m_blnProductCategoryActive = If(drReader.IsDBNull(8), New Nullable(Of Boolean), CType(drReader(8), Boolean))
        m_intfldProductCategoryGroup = If(drReader.IsDBNull(9), New Nullable(Of Integer), CType(drReader(9), Integer))
    End Sub

    ''' <summary>
    ''' A column whose ordinal is -1 is skipped and keeps its default.
    ''' </summary>
    Public Sub New(drReader As SqlDataReader, oOrdinals As Ordinals)
        If oOrdinals.FieldfldProductCategoryID > -1 Then m_lngfldProductCategoryID = CType(drReader(oOrdinals.FieldfldProductCategoryID), Long)
        If oOrdinals.FieldfldProductCategoryDescription > -1 Then m_strfldProductCategoryDescription = If(drReader.IsDBNull(oOrdinals.FieldfldProductCategoryDescription), Nothing, CType(drReader(oOrdinals.FieldfldProductCategoryDescription), String))
        If oOrdinals.FieldfldProductCategoryActive > -1 Then m_blnfldProductCategoryActive = CType(drReader(oOrdinals.FieldfldProductCategoryActive), Boolean)
        If oOrdinals.FieldProductCategoryForeColor > -1 Then m_strProductCategoryForeColor = If(drReader.IsDBNull(oOrdinals.FieldProductCategoryForeColor), Nothing, CType(drReader(oOrdinals.FieldProductCategoryForeColor), String))
        If oOrdinals.FieldProductCategoryBackColor > -1 Then m_strProductCategoryBackColor = If(drReader.IsDBNull(oOrdinals.FieldProductCategoryBackColor), Nothing, CType(drReader(oOrdinals.FieldProductCategoryBackColor), String))
        If oOrdinals.FieldProductCategorySortOrder > -1 Then m_intProductCategorySortOrder = If(drReader.IsDBNull(oOrdinals.FieldProductCategorySortOrder), New Nullable(Of Integer), CType(drReader(oOrdinals.FieldProductCategorySortOrder), Integer))
        If oOrdinals.FieldProductCategoryDescription > -1 Then m_strProductCategoryDescription = If(drReader.IsDBNull(oOrdinals.FieldProductCategoryDescription), Nothing, CType(drReader(oOrdinals.FieldProductCategoryDescription), String))
        If oOrdinals.FieldProductID > -1 Then m_decProductID = If(drReader.IsDBNull(oOrdinals.FieldProductID), New Nullable(Of Decimal), CType(drReader(oOrdinals.FieldProductID), Decimal))
        If oOrdinals.FieldProductCategoryActive > -1 Then m_blnProductCategoryActive = If(drReader.IsDBNull(oOrdinals.FieldProductCategoryActive), New Nullable(Of Boolean), CType(drReader(oOrdinals.FieldProductCategoryActive), Boolean))
        If oOrdinals.FieldfldProductCategoryGroup > -1 Then m_intfldProductCategoryGroup = If(drReader.IsDBNull(oOrdinals.FieldfldProductCategoryGroup), New Nullable(Of Integer), CType(drReader(oOrdinals.FieldfldProductCategoryGroup), Integer))
    End Sub
#End Region

#Region "Helper Classes"

    Public NotInheritable Class Ordinals
        Public FieldfldProductCategoryID As Integer
        Public FieldfldProductCategoryDescription As Integer
        Public FieldfldProductCategoryActive As Integer
        Public FieldProductCategoryForeColor As Integer
        Public FieldProductCategoryBackColor As Integer
        Public FieldProductCategorySortOrder As Integer
        Public FieldProductCategoryDescription As Integer
        Public FieldProductID As Integer
        Public FieldProductCategoryActive As Integer
        Public FieldfldProductCategoryGroup As Integer

        Public Sub New(drReader As SqlDataReader, Optional strFieldPrefix As String = Nothing)
            Dim lstFields As New List(Of String)
            For intField As Integer = 0 To drReader.FieldCount - 1
                lstFields.Add(drReader.GetName(intField).ToLower())
            Next
            Me.FieldfldProductCategoryID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductCategoryID").ToLower())
            Me.FieldfldProductCategoryDescription = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductCategoryDescription").ToLower())
            Me.FieldfldProductCategoryActive = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductCategoryActive").ToLower())
            Me.FieldProductCategoryForeColor = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "ProductCategoryForeColor").ToLower())
            Me.FieldProductCategoryBackColor = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "ProductCategoryBackColor").ToLower())
            Me.FieldProductCategorySortOrder = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "ProductCategorySortOrder").ToLower())
            Me.FieldProductCategoryDescription = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "ProductCategoryDescription").ToLower())
            Me.FieldProductID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "ProductID").ToLower())
            Me.FieldProductCategoryActive = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "ProductCategoryActive").ToLower())
            Me.FieldfldProductCategoryGroup = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductCategoryGroup").ToLower())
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
        scCommand.Parameters(0).Value = If(m_strfldProductCategoryDescription, DBNull.Value)
        scCommand.Parameters(1).Value = m_blnfldProductCategoryActive
        scCommand.Parameters(2).Value = If(m_strProductCategoryForeColor, DBNull.Value)
        scCommand.Parameters(3).Value = If(m_strProductCategoryBackColor, DBNull.Value)
        scCommand.Parameters(4).Value = If(m_intProductCategorySortOrder.HasValue, CType(m_intProductCategorySortOrder.Value, Object), DBNull.Value)
        scCommand.Parameters(5).Value = If(m_strProductCategoryDescription, DBNull.Value)
        scCommand.Parameters(6).Value = If(m_decProductID.HasValue, CType(m_decProductID.Value, Object), DBNull.Value)
        scCommand.Parameters(7).Value = If(m_blnProductCategoryActive.HasValue, CType(m_blnProductCategoryActive.Value, Object), DBNull.Value)
        scCommand.Parameters(8).Value = If(m_intfldProductCategoryGroup.HasValue, CType(m_intfldProductCategoryGroup.Value, Object), DBNull.Value)
    End Sub

    Protected Sub SetParamsUpdate(scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_lngfldProductCategoryID
        scCommand.Parameters(1).Value = If(m_strfldProductCategoryDescription, DBNull.Value)
        scCommand.Parameters(2).Value = m_blnfldProductCategoryActive
        scCommand.Parameters(3).Value = If(m_strProductCategoryForeColor, DBNull.Value)
        scCommand.Parameters(4).Value = If(m_strProductCategoryBackColor, DBNull.Value)
        scCommand.Parameters(5).Value = If(m_intProductCategorySortOrder.HasValue, CType(m_intProductCategorySortOrder.Value, Object), DBNull.Value)
        scCommand.Parameters(6).Value = If(m_strProductCategoryDescription, DBNull.Value)
        scCommand.Parameters(7).Value = If(m_decProductID.HasValue, CType(m_decProductID.Value, Object), DBNull.Value)
        scCommand.Parameters(8).Value = If(m_blnProductCategoryActive.HasValue, CType(m_blnProductCategoryActive.Value, Object), DBNull.Value)
        scCommand.Parameters(9).Value = If(m_intfldProductCategoryGroup.HasValue, CType(m_intfldProductCategoryGroup.Value, Object), DBNull.Value)
    End Sub

    Protected Sub SetRowMerge(drRow As DataRow)
        drRow(0) = m_lngfldProductCategoryID
        drRow(1) = If(m_strfldProductCategoryDescription, DBNull.Value)
        drRow(2) = m_blnfldProductCategoryActive
        drRow(3) = If(m_strProductCategoryForeColor, DBNull.Value)
        drRow(4) = If(m_strProductCategoryBackColor, DBNull.Value)
        drRow(5) = If(m_intProductCategorySortOrder.HasValue, CType(m_intProductCategorySortOrder.Value, Object), DBNull.Value)
        drRow(6) = If(m_strProductCategoryDescription, DBNull.Value)
        drRow(7) = If(m_decProductID.HasValue, CType(m_decProductID.Value, Object), DBNull.Value)
        drRow(8) = If(m_blnProductCategoryActive.HasValue, CType(m_blnProductCategoryActive.Value, Object), DBNull.Value)
        drRow(9) = If(m_intfldProductCategoryGroup.HasValue, CType(m_intfldProductCategoryGroup.Value, Object), DBNull.Value)
        drRow(10) = m_blnIsDirty
    End Sub
#End Region

#Region "Loaders"

    Public Shared Function LoadAll(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsProductCategory)
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    Public Shared Function LoadByID(lngfldProductCategoryID As Long, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As DbPcsProductCategory
        Using scCommand As SqlCommand = CreateSelect(New String() {"[fldProductCategoryID] = @fldProductCategoryID"}, New SqlParameter() {CreateParam("@fldProductCategoryID", SqlDbType.BigInt, lngfldProductCategoryID)}, Nothing, scConnection, stTransaction)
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
                        If drReader.Read() Then fldProductCategoryID = drReader(0)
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
    Public Shared Function Save(lstRecords As List(Of DbPcsProductCategory), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Changes
        Dim llstRecords As New LinkedList(Of DbPcsProductCategory)
        For Each oRecord As DbPcsProductCategory In lstRecords
            If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then llstRecords.AddLast(oRecord)
        Next
        Return BulkMerge(llstRecords.ToArray(), True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Creates #Source, uploads the records, merges them, then drops #Source. Inside a caller's
    ''' transaction the drop is skipped after a failure, which the rollback undoes.
    ''' </summary>
    Protected Shared Function BulkMerge(atRecords As DbPcsProductCategory(), blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As Changes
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

        For Each oRecord As DbPcsProductCategory In atRecords
            oRecord.m_blnIsNew = False
            oRecord.m_blnIsDirty = False
        Next
        Return oChanges
    End Function

    Protected Shared Function ProcessMerge(atRecords As DbPcsProductCategory(), scMerge As SqlCommand) As Changes
        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer
        Using drChanges As SqlDataReader = scMerge.ExecuteReader()
            Try
                While drChanges.Read()
                    ' A deleted row has no source row, so its index is NULL.
                    If Not drChanges.IsDBNull(2) Then atRecords(CInt(drChanges(2))).fldProductCategoryID = drChanges(0)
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

    Protected Shared Sub UploadMergeRecordsToTemp(atRecords As DbPcsProductCategory(), scConnection As SqlConnection, stTransaction As SqlTransaction)
        Using dt As DataTable = CreateBulkMergeTable()
            Dim drRow As DataRow
            For Each oRecord As DbPcsProductCategory In atRecords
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
        Const strSQL As String = "CREATE TABLE [#Source] ([fldProductCategoryID] BIGINT, [fldProductCategoryDescription] VARCHAR(MAX), [fldProductCategoryActive] BIT, [ProductCategoryForeColor] NVARCHAR(MAX), [ProductCategoryBackColor] NVARCHAR(MAX), [ProductCategorySortOrder] INT, [ProductCategoryDescription] NVARCHAR(MAX), [ProductID] DECIMAL(29, 9), [ProductCategoryActive] BIT, [fldProductCategoryGroup] INT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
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
        Dim dt As New DataTable("ProductCategory")
        dt.Columns.Add("fldProductCategoryID", GetType(Long))
        dt.Columns.Add("fldProductCategoryDescription", GetType(String))
        dt.Columns.Add("fldProductCategoryActive", GetType(Boolean))
        dt.Columns.Add("ProductCategoryForeColor", GetType(String))
        dt.Columns.Add("ProductCategoryBackColor", GetType(String))
        dt.Columns.Add("ProductCategorySortOrder", GetType(Integer))
        dt.Columns.Add("ProductCategoryDescription", GetType(String))
        dt.Columns.Add("ProductID", GetType(Decimal))
        dt.Columns.Add("ProductCategoryActive", GetType(Boolean))
        dt.Columns.Add("fldProductCategoryGroup", GetType(Integer))
        dt.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        Return dt
    End Function
#End Region

#Region "Data access helper functions"

    Protected Shared Function LoadFromCommand(scCommand As SqlCommand) As DbPcsProductCategory
        Dim oRecord As DbPcsProductCategory = Nothing
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                If drReader.Read() Then oRecord = New DbPcsProductCategory(drReader)
            Finally
                drReader.Close()
            End Try
        End Using
        Return oRecord
    End Function

    Protected Shared Function LoadFromCommandList(scCommand As SqlCommand) As List(Of DbPcsProductCategory)
        Dim lstRecords As New List(Of DbPcsProductCategory)
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                While drReader.Read()
                    lstRecords.Add(New DbPcsProductCategory(drReader))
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
        strSQL &= String.Join(", ", EscapedSelectFields) & vbCrLf & "FROM [ProductCategory]"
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
        Const strSQL As String = "DECLARE @Output TABLE([fldProductCategoryID] BIGINT);" & vbCrLf & "INSERT INTO [ProductCategory] ([fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup])" & vbCrLf & "OUTPUT INSERTED.[fldProductCategoryID] INTO @Output" & vbCrLf & "VALUES (@fldProductCategoryDescription, @fldProductCategoryActive, @ProductCategoryForeColor, @ProductCategoryBackColor, @ProductCategorySortOrder, @ProductCategoryDescription, @ProductID, @ProductCategoryActive, @fldProductCategoryGroup);" & vbCrLf & "SELECT * FROM @Output"
        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@fldProductCategoryDescription", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldProductCategoryActive", SqlDbType.Bit)
        scCommand.Parameters.Add("@ProductCategoryForeColor", SqlDbType.Char)
        scCommand.Parameters.Add("@ProductCategoryBackColor", SqlDbType.Char)
        scCommand.Parameters.Add("@ProductCategorySortOrder", SqlDbType.Int)
        scCommand.Parameters.Add("@ProductCategoryDescription", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@ProductID", SqlDbType.Decimal)
        scCommand.Parameters.Add("@ProductCategoryActive", SqlDbType.Bit)
        scCommand.Parameters.Add("@fldProductCategoryGroup", SqlDbType.Int)
        Return scCommand
    End Function

    Protected Shared Function CreateUpdate(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Const strSQL As String = "UPDATE [ProductCategory]" & vbCrLf & "SET [fldProductCategoryDescription] = @fldProductCategoryDescription, [fldProductCategoryActive] = @fldProductCategoryActive, [ProductCategoryForeColor] = @ProductCategoryForeColor, [ProductCategoryBackColor] = @ProductCategoryBackColor, [ProductCategorySortOrder] = @ProductCategorySortOrder, [ProductCategoryDescription] = @ProductCategoryDescription, [ProductID] = @ProductID, [ProductCategoryActive] = @ProductCategoryActive, [fldProductCategoryGroup] = @fldProductCategoryGroup" & vbCrLf & "WHERE ([fldProductCategoryID] = @fldProductCategoryID)"
        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@fldProductCategoryID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldProductCategoryDescription", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldProductCategoryActive", SqlDbType.Bit)
        scCommand.Parameters.Add("@ProductCategoryForeColor", SqlDbType.Char)
        scCommand.Parameters.Add("@ProductCategoryBackColor", SqlDbType.Char)
        scCommand.Parameters.Add("@ProductCategorySortOrder", SqlDbType.Int)
        scCommand.Parameters.Add("@ProductCategoryDescription", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@ProductID", SqlDbType.Decimal)
        scCommand.Parameters.Add("@ProductCategoryActive", SqlDbType.Bit)
        scCommand.Parameters.Add("@fldProductCategoryGroup", SqlDbType.Int)
        Return scCommand
    End Function

    ''' <summary>
    ''' Rows pair on the key. A matched row is updated only when its __MODIFIED__ flag is set, and
    ''' with delete on, every row missing from #Source is removed.
    ''' </summary>
    Protected Shared Function CreateBulkMerge(blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "DECLARE @Output TABLE([fldProductCategoryID] BIGINT, [__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbCrLf
        strSQL &= "MERGE INTO [ProductCategory] AS d" & vbCrLf & "USING [#Source] AS s" & vbCrLf & "ON (d.[fldProductCategoryID] = s.[fldProductCategoryID])" & vbCrLf
        If blnInsert Then
            strSQL &= "WHEN NOT MATCHED BY TARGET" & vbCrLf & "    THEN INSERT ([fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup])" & vbCrLf & "    VALUES (s.[fldProductCategoryDescription], s.[fldProductCategoryActive], s.[ProductCategoryForeColor], s.[ProductCategoryBackColor], s.[ProductCategorySortOrder], s.[ProductCategoryDescription], s.[ProductID], s.[ProductCategoryActive], s.[fldProductCategoryGroup])" & vbCrLf
        End If
        If blnDelete Then
            strSQL &= "WHEN NOT MATCHED BY SOURCE" & vbCrLf & "    THEN DELETE" & vbCrLf
        End If
        If blnUpdate Then
            strSQL &= "WHEN MATCHED AND [" & BULK_MERGE_MODIFIED_FLAG_FIELD & "] = 1" & vbCrLf & "    THEN UPDATE SET d.[fldProductCategoryDescription] = s.[fldProductCategoryDescription], d.[fldProductCategoryActive] = s.[fldProductCategoryActive], d.[ProductCategoryForeColor] = s.[ProductCategoryForeColor], d.[ProductCategoryBackColor] = s.[ProductCategoryBackColor], d.[ProductCategorySortOrder] = s.[ProductCategorySortOrder], d.[ProductCategoryDescription] = s.[ProductCategoryDescription], d.[ProductID] = s.[ProductID], d.[ProductCategoryActive] = s.[ProductCategoryActive], d.[fldProductCategoryGroup] = s.[fldProductCategoryGroup]" & vbCrLf
        End If
        strSQL &= "OUTPUT INSERTED.[fldProductCategoryID], $action, s.[__RecordIndex__] INTO @Output;" & vbCrLf
        strSQL &= "SELECT * FROM @Output"
        Return New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
    End Function
#End Region

#Region "Selector Methods"
    Public Shared Function LoadAllActive(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsProductCategory)
        Using scCommand As SqlCommand = CreateSelect(New String() {"[fldProductCategoryActive] = 1"}, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function
#End Region

End Class
