Imports System.Data.SqlClient
Imports System.ComponentModel

''' <summary>
''' One row of [Supplier]. New objects are new, loaded ones are clean, and every setter but the
''' key's marks the record dirty. The shared Save moves a list through the temp table #Source.
''' </summary>
Public Class DbPcsSupplier
    Implements INotifyPropertyChanged

    Public Const SQLTIMEOUT As Integer = 30
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

#Region "Fields"
    Private m_strfldSupplierCode As String
    Private m_strfldSupplierName As String
    Private m_strfldSupplierAddress As String
    Private m_strfldSupplierCity As String
    Private m_strfldSupplierPostCode As String
    Private m_strfldSupplierTel As String
    Private m_strfldSupplierFax As String
    Private m_strfldSupplierEmail As String
    Private m_strfldSupplierWeb As String
    Private m_strfldSupplierABN As String
    Private m_strfldSupplierContact1 As String
    Private m_strfldSupplierContact2 As String
    Private m_blnfldSupplierActive As Boolean
    Private m_strfldSupplierState As String
    Private m_strfldSupplierTerms As String
    Private m_blnfldSupplierExcludeExport As Nullable(Of Boolean)

    Private m_blnIsNew As Boolean
    Private m_blnIsDirty As Boolean

    Public Shared ReadOnly EscapedSelectFields As String() = New String() {"[fldSupplierCode]", "[fldSupplierName]", "[fldSupplierAddress]", "[fldSupplierCity]", "[fldSupplierPostCode]", "[fldSupplierTel]", "[fldSupplierFax]", "[fldSupplierEmail]", "[fldSupplierWeb]", "[fldSupplierABN]", "[fldSupplierContact1]", "[fldSupplierContact2]", "[fldSupplierActive]", "[fldSupplierState]", "[fldSupplierTerms]", "[fldSupplierExcludeExport]"}
#End Region

#Region "Properties"

    Public Property fldSupplierCode As String
        Get
            Return m_strfldSupplierCode
        End Get
        Set(value As String)
            If Object.Equals(m_strfldSupplierCode, value) Then Return
            m_strfldSupplierCode = value
            RaisePropertyChanged("fldSupplierCode")
        End Set
    End Property

    Public Property fldSupplierName As String
        Get
            Return m_strfldSupplierName
        End Get
        Set(value As String)
            If Object.Equals(m_strfldSupplierName, value) Then Return
            m_strfldSupplierName = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldSupplierName")
        End Set
    End Property

    Public Property fldSupplierAddress As String
        Get
            Return m_strfldSupplierAddress
        End Get
        Set(value As String)
            If Object.Equals(m_strfldSupplierAddress, value) Then Return
            m_strfldSupplierAddress = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldSupplierAddress")
        End Set
    End Property

    Public Property fldSupplierCity As String
        Get
            Return m_strfldSupplierCity
        End Get
        Set(value As String)
            If Object.Equals(m_strfldSupplierCity, value) Then Return
            m_strfldSupplierCity = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldSupplierCity")
        End Set
    End Property

    Public Property fldSupplierPostCode As String
        Get
            Return m_strfldSupplierPostCode
        End Get
        Set(value As String)
            If Object.Equals(m_strfldSupplierPostCode, value) Then Return
            m_strfldSupplierPostCode = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldSupplierPostCode")
        End Set
    End Property

    Public Property fldSupplierTel As String
        Get
            Return m_strfldSupplierTel
        End Get
        Set(value As String)
            If Object.Equals(m_strfldSupplierTel, value) Then Return
            m_strfldSupplierTel = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldSupplierTel")
        End Set
    End Property

    Public Property fldSupplierFax As String
        Get
            Return m_strfldSupplierFax
        End Get
        Set(value As String)
            If Object.Equals(m_strfldSupplierFax, value) Then Return
            m_strfldSupplierFax = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldSupplierFax")
        End Set
    End Property

    Public Property fldSupplierEmail As String
        Get
            Return m_strfldSupplierEmail
        End Get
        Set(value As String)
            If Object.Equals(m_strfldSupplierEmail, value) Then Return
            m_strfldSupplierEmail = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldSupplierEmail")
        End Set
    End Property

    Public Property fldSupplierWeb As String
        Get
            Return m_strfldSupplierWeb
        End Get
        Set(value As String)
            If Object.Equals(m_strfldSupplierWeb, value) Then Return
            m_strfldSupplierWeb = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldSupplierWeb")
        End Set
    End Property

    Public Property fldSupplierABN As String
        Get
            Return m_strfldSupplierABN
        End Get
        Set(value As String)
            If Object.Equals(m_strfldSupplierABN, value) Then Return
            m_strfldSupplierABN = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldSupplierABN")
        End Set
    End Property

    Public Property fldSupplierContact1 As String
        Get
            Return m_strfldSupplierContact1
        End Get
        Set(value As String)
            If Object.Equals(m_strfldSupplierContact1, value) Then Return
            m_strfldSupplierContact1 = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldSupplierContact1")
        End Set
    End Property

    Public Property fldSupplierContact2 As String
        Get
            Return m_strfldSupplierContact2
        End Get
        Set(value As String)
            If Object.Equals(m_strfldSupplierContact2, value) Then Return
            m_strfldSupplierContact2 = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldSupplierContact2")
        End Set
    End Property

    Public Property fldSupplierActive As Boolean
        Get
            Return m_blnfldSupplierActive
        End Get
        Set(value As Boolean)
            If Object.Equals(m_blnfldSupplierActive, value) Then Return
            m_blnfldSupplierActive = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldSupplierActive")
        End Set
    End Property

    Public Property fldSupplierState As String
        Get
            Return m_strfldSupplierState
        End Get
        Set(value As String)
            If Object.Equals(m_strfldSupplierState, value) Then Return
            m_strfldSupplierState = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldSupplierState")
        End Set
    End Property

    Public Property fldSupplierTerms As String
        Get
            Return m_strfldSupplierTerms
        End Get
        Set(value As String)
            If Object.Equals(m_strfldSupplierTerms, value) Then Return
            m_strfldSupplierTerms = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldSupplierTerms")
        End Set
    End Property

    Public Property fldSupplierExcludeExport As Nullable(Of Boolean)
        Get
            Return m_blnfldSupplierExcludeExport
        End Get
        Set(value As Nullable(Of Boolean))
            If Object.Equals(m_blnfldSupplierExcludeExport, value) Then Return
            m_blnfldSupplierExcludeExport = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldSupplierExcludeExport")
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
        m_strfldSupplierCode = If(drReader.IsDBNull(0), Nothing, CType(drReader(0), String))
        m_strfldSupplierName = If(drReader.IsDBNull(1), Nothing, CType(drReader(1), String))
        m_strfldSupplierAddress = If(drReader.IsDBNull(2), Nothing, CType(drReader(2), String))
        m_strfldSupplierCity = If(drReader.IsDBNull(3), Nothing, CType(drReader(3), String))
        m_strfldSupplierPostCode = If(drReader.IsDBNull(4), Nothing, CType(drReader(4), String))
        m_strfldSupplierTel = If(drReader.IsDBNull(5), Nothing, CType(drReader(5), String))
        m_strfldSupplierFax = If(drReader.IsDBNull(6), Nothing, CType(drReader(6), String))
        m_strfldSupplierEmail = If(drReader.IsDBNull(7), Nothing, CType(drReader(7), String))
        m_strfldSupplierWeb = If(drReader.IsDBNull(8), Nothing, CType(drReader(8), String))
        m_strfldSupplierABN = If(drReader.IsDBNull(9), Nothing, CType(drReader(9), String))
        m_strfldSupplierContact1 = If(drReader.IsDBNull(10), Nothing, CType(drReader(10), String))
        m_strfldSupplierContact2 = If(drReader.IsDBNull(11), Nothing, CType(drReader(11), String))
        m_blnfldSupplierActive = CType(drReader(12), Boolean)
        m_strfldSupplierState = If(drReader.IsDBNull(13), Nothing, CType(drReader(13), String))
        m_strfldSupplierTerms = If(drReader.IsDBNull(14), Nothing, CType(drReader(14), String))
        m_blnfldSupplierExcludeExport = If(drReader.IsDBNull(15), New Nullable(Of Boolean), CType(drReader(15), Boolean))
    End Sub

    ''' <summary>
    ''' A column whose ordinal is -1 is skipped and keeps its default.
    ''' </summary>
    Public Sub New(drReader As SqlDataReader, oOrdinals As Ordinals)
        If oOrdinals.FieldfldSupplierCode > -1 Then m_strfldSupplierCode = If(drReader.IsDBNull(oOrdinals.FieldfldSupplierCode), Nothing, CType(drReader(oOrdinals.FieldfldSupplierCode), String))
        If oOrdinals.FieldfldSupplierName > -1 Then m_strfldSupplierName = If(drReader.IsDBNull(oOrdinals.FieldfldSupplierName), Nothing, CType(drReader(oOrdinals.FieldfldSupplierName), String))
        If oOrdinals.FieldfldSupplierAddress > -1 Then m_strfldSupplierAddress = If(drReader.IsDBNull(oOrdinals.FieldfldSupplierAddress), Nothing, CType(drReader(oOrdinals.FieldfldSupplierAddress), String))
        If oOrdinals.FieldfldSupplierCity > -1 Then m_strfldSupplierCity = If(drReader.IsDBNull(oOrdinals.FieldfldSupplierCity), Nothing, CType(drReader(oOrdinals.FieldfldSupplierCity), String))
        If oOrdinals.FieldfldSupplierPostCode > -1 Then m_strfldSupplierPostCode = If(drReader.IsDBNull(oOrdinals.FieldfldSupplierPostCode), Nothing, CType(drReader(oOrdinals.FieldfldSupplierPostCode), String))
        If oOrdinals.FieldfldSupplierTel > -1 Then m_strfldSupplierTel = If(drReader.IsDBNull(oOrdinals.FieldfldSupplierTel), Nothing, CType(drReader(oOrdinals.FieldfldSupplierTel), String))
        If oOrdinals.FieldfldSupplierFax > -1 Then m_strfldSupplierFax = If(drReader.IsDBNull(oOrdinals.FieldfldSupplierFax), Nothing, CType(drReader(oOrdinals.FieldfldSupplierFax), String))
        If oOrdinals.FieldfldSupplierEmail > -1 Then m_strfldSupplierEmail = If(drReader.IsDBNull(oOrdinals.FieldfldSupplierEmail), Nothing, CType(drReader(oOrdinals.FieldfldSupplierEmail), String))
        If oOrdinals.FieldfldSupplierWeb > -1 Then m_strfldSupplierWeb = If(drReader.IsDBNull(oOrdinals.FieldfldSupplierWeb), Nothing, CType(drReader(oOrdinals.FieldfldSupplierWeb), String))
        If oOrdinals.FieldfldSupplierABN > -1 Then m_strfldSupplierABN = If(drReader.IsDBNull(oOrdinals.FieldfldSupplierABN), Nothing, CType(drReader(oOrdinals.FieldfldSupplierABN), String))
        If oOrdinals.FieldfldSupplierContact1 > -1 Then m_strfldSupplierContact1 = If(drReader.IsDBNull(oOrdinals.FieldfldSupplierContact1), Nothing, CType(drReader(oOrdinals.FieldfldSupplierContact1), String))
        If oOrdinals.FieldfldSupplierContact2 > -1 Then m_strfldSupplierContact2 = If(drReader.IsDBNull(oOrdinals.FieldfldSupplierContact2), Nothing, CType(drReader(oOrdinals.FieldfldSupplierContact2), String))
        If oOrdinals.FieldfldSupplierActive > -1 Then m_blnfldSupplierActive = CType(drReader(oOrdinals.FieldfldSupplierActive), Boolean)
        If oOrdinals.FieldfldSupplierState > -1 Then m_strfldSupplierState = If(drReader.IsDBNull(oOrdinals.FieldfldSupplierState), Nothing, CType(drReader(oOrdinals.FieldfldSupplierState), String))
        If oOrdinals.FieldfldSupplierTerms > -1 Then m_strfldSupplierTerms = If(drReader.IsDBNull(oOrdinals.FieldfldSupplierTerms), Nothing, CType(drReader(oOrdinals.FieldfldSupplierTerms), String))
        If oOrdinals.FieldfldSupplierExcludeExport > -1 Then m_blnfldSupplierExcludeExport = If(drReader.IsDBNull(oOrdinals.FieldfldSupplierExcludeExport), New Nullable(Of Boolean), CType(drReader(oOrdinals.FieldfldSupplierExcludeExport), Boolean))
    End Sub
#End Region

#Region "Helper Classes"

    Public NotInheritable Class Ordinals
        Public FieldfldSupplierCode As Integer
        Public FieldfldSupplierName As Integer
        Public FieldfldSupplierAddress As Integer
        Public FieldfldSupplierCity As Integer
        Public FieldfldSupplierPostCode As Integer
        Public FieldfldSupplierTel As Integer
        Public FieldfldSupplierFax As Integer
        Public FieldfldSupplierEmail As Integer
        Public FieldfldSupplierWeb As Integer
        Public FieldfldSupplierABN As Integer
        Public FieldfldSupplierContact1 As Integer
        Public FieldfldSupplierContact2 As Integer
        Public FieldfldSupplierActive As Integer
        Public FieldfldSupplierState As Integer
        Public FieldfldSupplierTerms As Integer
        Public FieldfldSupplierExcludeExport As Integer

        Public Sub New(drReader As SqlDataReader, Optional strFieldPrefix As String = Nothing)
            Dim lstFields As New List(Of String)
            For intField As Integer = 0 To drReader.FieldCount - 1
                lstFields.Add(drReader.GetName(intField).ToLower())
            Next
            Me.FieldfldSupplierCode = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSupplierCode").ToLower())
            Me.FieldfldSupplierName = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSupplierName").ToLower())
            Me.FieldfldSupplierAddress = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSupplierAddress").ToLower())
            Me.FieldfldSupplierCity = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSupplierCity").ToLower())
            Me.FieldfldSupplierPostCode = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSupplierPostCode").ToLower())
            Me.FieldfldSupplierTel = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSupplierTel").ToLower())
            Me.FieldfldSupplierFax = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSupplierFax").ToLower())
            Me.FieldfldSupplierEmail = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSupplierEmail").ToLower())
            Me.FieldfldSupplierWeb = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSupplierWeb").ToLower())
            Me.FieldfldSupplierABN = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSupplierABN").ToLower())
            Me.FieldfldSupplierContact1 = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSupplierContact1").ToLower())
            Me.FieldfldSupplierContact2 = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSupplierContact2").ToLower())
            Me.FieldfldSupplierActive = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSupplierActive").ToLower())
            Me.FieldfldSupplierState = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSupplierState").ToLower())
            Me.FieldfldSupplierTerms = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSupplierTerms").ToLower())
            Me.FieldfldSupplierExcludeExport = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSupplierExcludeExport").ToLower())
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
        scCommand.Parameters(0).Value = If(m_strfldSupplierCode, DBNull.Value)
        scCommand.Parameters(1).Value = If(m_strfldSupplierName, DBNull.Value)
        scCommand.Parameters(2).Value = If(m_strfldSupplierAddress, DBNull.Value)
        scCommand.Parameters(3).Value = If(m_strfldSupplierCity, DBNull.Value)
        scCommand.Parameters(4).Value = If(m_strfldSupplierPostCode, DBNull.Value)
        scCommand.Parameters(5).Value = If(m_strfldSupplierTel, DBNull.Value)
        scCommand.Parameters(6).Value = If(m_strfldSupplierFax, DBNull.Value)
        scCommand.Parameters(7).Value = If(m_strfldSupplierEmail, DBNull.Value)
        scCommand.Parameters(8).Value = If(m_strfldSupplierWeb, DBNull.Value)
        scCommand.Parameters(9).Value = If(m_strfldSupplierABN, DBNull.Value)
        scCommand.Parameters(10).Value = If(m_strfldSupplierContact1, DBNull.Value)
        scCommand.Parameters(11).Value = If(m_strfldSupplierContact2, DBNull.Value)
        scCommand.Parameters(12).Value = m_blnfldSupplierActive
        scCommand.Parameters(13).Value = If(m_strfldSupplierState, DBNull.Value)
        scCommand.Parameters(14).Value = If(m_strfldSupplierTerms, DBNull.Value)
        scCommand.Parameters(15).Value = If(m_blnfldSupplierExcludeExport.HasValue, CType(m_blnfldSupplierExcludeExport.Value, Object), DBNull.Value)
    End Sub

    Protected Sub SetParamsUpdate(scCommand As SqlCommand)
        scCommand.Parameters(0).Value = If(m_strfldSupplierCode, DBNull.Value)
        scCommand.Parameters(1).Value = If(m_strfldSupplierName, DBNull.Value)
        scCommand.Parameters(2).Value = If(m_strfldSupplierAddress, DBNull.Value)
        scCommand.Parameters(3).Value = If(m_strfldSupplierCity, DBNull.Value)
        scCommand.Parameters(4).Value = If(m_strfldSupplierPostCode, DBNull.Value)
        scCommand.Parameters(5).Value = If(m_strfldSupplierTel, DBNull.Value)
        scCommand.Parameters(6).Value = If(m_strfldSupplierFax, DBNull.Value)
        scCommand.Parameters(7).Value = If(m_strfldSupplierEmail, DBNull.Value)
        scCommand.Parameters(8).Value = If(m_strfldSupplierWeb, DBNull.Value)
        scCommand.Parameters(9).Value = If(m_strfldSupplierABN, DBNull.Value)
        scCommand.Parameters(10).Value = If(m_strfldSupplierContact1, DBNull.Value)
        scCommand.Parameters(11).Value = If(m_strfldSupplierContact2, DBNull.Value)
        scCommand.Parameters(12).Value = m_blnfldSupplierActive
        scCommand.Parameters(13).Value = If(m_strfldSupplierState, DBNull.Value)
        scCommand.Parameters(14).Value = If(m_strfldSupplierTerms, DBNull.Value)
        scCommand.Parameters(15).Value = If(m_blnfldSupplierExcludeExport.HasValue, CType(m_blnfldSupplierExcludeExport.Value, Object), DBNull.Value)
    End Sub

    Protected Sub SetRowMerge(drRow As DataRow)
        drRow(0) = If(m_strfldSupplierCode, DBNull.Value)
        drRow(1) = If(m_strfldSupplierName, DBNull.Value)
        drRow(2) = If(m_strfldSupplierAddress, DBNull.Value)
        drRow(3) = If(m_strfldSupplierCity, DBNull.Value)
        drRow(4) = If(m_strfldSupplierPostCode, DBNull.Value)
        drRow(5) = If(m_strfldSupplierTel, DBNull.Value)
        drRow(6) = If(m_strfldSupplierFax, DBNull.Value)
        drRow(7) = If(m_strfldSupplierEmail, DBNull.Value)
        drRow(8) = If(m_strfldSupplierWeb, DBNull.Value)
        drRow(9) = If(m_strfldSupplierABN, DBNull.Value)
        drRow(10) = If(m_strfldSupplierContact1, DBNull.Value)
        drRow(11) = If(m_strfldSupplierContact2, DBNull.Value)
        drRow(12) = m_blnfldSupplierActive
        drRow(13) = If(m_strfldSupplierState, DBNull.Value)
        drRow(14) = If(m_strfldSupplierTerms, DBNull.Value)
        drRow(15) = If(m_blnfldSupplierExcludeExport.HasValue, CType(m_blnfldSupplierExcludeExport.Value, Object), DBNull.Value)
        drRow(16) = m_blnIsDirty
    End Sub
#End Region

#Region "Loaders"

    Public Shared Function LoadAll(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsSupplier)
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    Public Shared Function LoadByID(strfldSupplierCode As String, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As DbPcsSupplier
        Using scCommand As SqlCommand = CreateSelect(New String() {"[fldSupplierCode] = @fldSupplierCode"}, New SqlParameter() {CreateParam("@fldSupplierCode", SqlDbType.VarChar, strfldSupplierCode)}, Nothing, scConnection, stTransaction)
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
    Public Shared Function Save(lstRecords As List(Of DbPcsSupplier), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Changes
        Dim llstRecords As New LinkedList(Of DbPcsSupplier)
        For Each oRecord As DbPcsSupplier In lstRecords
            If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then llstRecords.AddLast(oRecord)
        Next
        Return BulkMerge(llstRecords.ToArray(), True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Creates #Source, uploads the records, merges them, then drops #Source. Inside a caller's
    ''' transaction the drop is skipped after a failure, which the rollback undoes.
    ''' </summary>
    Protected Shared Function BulkMerge(atRecords As DbPcsSupplier(), blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As Changes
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

        For Each oRecord As DbPcsSupplier In atRecords
            oRecord.m_blnIsNew = False
            oRecord.m_blnIsDirty = False
        Next
        Return oChanges
    End Function

    Protected Shared Function ProcessMerge(atRecords As DbPcsSupplier(), scMerge As SqlCommand) As Changes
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

    Protected Shared Sub UploadMergeRecordsToTemp(atRecords As DbPcsSupplier(), scConnection As SqlConnection, stTransaction As SqlTransaction)
        Using dt As DataTable = CreateBulkMergeTable()
            Dim drRow As DataRow
            For Each oRecord As DbPcsSupplier In atRecords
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
        Const strSQL As String = "CREATE TABLE [#Source] ([fldSupplierCode] VARCHAR(MAX), [fldSupplierName] VARCHAR(MAX), [fldSupplierAddress] VARCHAR(MAX), [fldSupplierCity] VARCHAR(MAX), [fldSupplierPostCode] VARCHAR(MAX), [fldSupplierTel] VARCHAR(MAX), [fldSupplierFax] VARCHAR(MAX), [fldSupplierEmail] NVARCHAR(MAX), [fldSupplierWeb] VARCHAR(MAX), [fldSupplierABN] VARCHAR(MAX), [fldSupplierContact1] VARCHAR(MAX), [fldSupplierContact2] VARCHAR(MAX), [fldSupplierActive] BIT, [fldSupplierState] VARCHAR(MAX), [fldSupplierTerms] NVARCHAR(MAX), [fldSupplierExcludeExport] BIT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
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
        Dim dt As New DataTable("Supplier")
        dt.Columns.Add("fldSupplierCode", GetType(String))
        dt.Columns.Add("fldSupplierName", GetType(String))
        dt.Columns.Add("fldSupplierAddress", GetType(String))
        dt.Columns.Add("fldSupplierCity", GetType(String))
        dt.Columns.Add("fldSupplierPostCode", GetType(String))
        dt.Columns.Add("fldSupplierTel", GetType(String))
        dt.Columns.Add("fldSupplierFax", GetType(String))
        dt.Columns.Add("fldSupplierEmail", GetType(String))
        dt.Columns.Add("fldSupplierWeb", GetType(String))
        dt.Columns.Add("fldSupplierABN", GetType(String))
        dt.Columns.Add("fldSupplierContact1", GetType(String))
        dt.Columns.Add("fldSupplierContact2", GetType(String))
        dt.Columns.Add("fldSupplierActive", GetType(Boolean))
        dt.Columns.Add("fldSupplierState", GetType(String))
        dt.Columns.Add("fldSupplierTerms", GetType(String))
        dt.Columns.Add("fldSupplierExcludeExport", GetType(Boolean))
        dt.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        Return dt
    End Function
#End Region

#Region "Data access helper functions"

    Protected Shared Function LoadFromCommand(scCommand As SqlCommand) As DbPcsSupplier
        Dim oRecord As DbPcsSupplier = Nothing
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                If drReader.Read() Then oRecord = New DbPcsSupplier(drReader)
            Finally
                drReader.Close()
            End Try
        End Using
        Return oRecord
    End Function

    Protected Shared Function LoadFromCommandList(scCommand As SqlCommand) As List(Of DbPcsSupplier)
        Dim lstRecords As New List(Of DbPcsSupplier)
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                While drReader.Read()
                    lstRecords.Add(New DbPcsSupplier(drReader))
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
        strSQL &= String.Join(", ", EscapedSelectFields) & vbCrLf & "FROM [Supplier]"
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
        Const strSQL As String = "INSERT INTO [Supplier] ([fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport])" & vbCrLf & "VALUES (@fldSupplierCode, @fldSupplierName, @fldSupplierAddress, @fldSupplierCity, @fldSupplierPostCode, @fldSupplierTel, @fldSupplierFax, @fldSupplierEmail, @fldSupplierWeb, @fldSupplierABN, @fldSupplierContact1, @fldSupplierContact2, @fldSupplierActive, @fldSupplierState, @fldSupplierTerms, @fldSupplierExcludeExport)"
        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@fldSupplierCode", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldSupplierName", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldSupplierAddress", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldSupplierCity", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldSupplierPostCode", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldSupplierTel", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldSupplierFax", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldSupplierEmail", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@fldSupplierWeb", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldSupplierABN", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldSupplierContact1", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldSupplierContact2", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldSupplierActive", SqlDbType.Bit)
        scCommand.Parameters.Add("@fldSupplierState", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldSupplierTerms", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@fldSupplierExcludeExport", SqlDbType.Bit)
        Return scCommand
    End Function

    Protected Shared Function CreateUpdate(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Const strSQL As String = "UPDATE [Supplier]" & vbCrLf & "SET [fldSupplierName] = @fldSupplierName, [fldSupplierAddress] = @fldSupplierAddress, [fldSupplierCity] = @fldSupplierCity, [fldSupplierPostCode] = @fldSupplierPostCode, [fldSupplierTel] = @fldSupplierTel, [fldSupplierFax] = @fldSupplierFax, [fldSupplierEmail] = @fldSupplierEmail, [fldSupplierWeb] = @fldSupplierWeb, [fldSupplierABN] = @fldSupplierABN, [fldSupplierContact1] = @fldSupplierContact1, [fldSupplierContact2] = @fldSupplierContact2, [fldSupplierActive] = @fldSupplierActive, [fldSupplierState] = @fldSupplierState, [fldSupplierTerms] = @fldSupplierTerms, [fldSupplierExcludeExport] = @fldSupplierExcludeExport" & vbCrLf & "WHERE ([fldSupplierCode] = @fldSupplierCode)"
        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@fldSupplierCode", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldSupplierName", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldSupplierAddress", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldSupplierCity", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldSupplierPostCode", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldSupplierTel", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldSupplierFax", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldSupplierEmail", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@fldSupplierWeb", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldSupplierABN", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldSupplierContact1", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldSupplierContact2", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldSupplierActive", SqlDbType.Bit)
        scCommand.Parameters.Add("@fldSupplierState", SqlDbType.VarChar)
        scCommand.Parameters.Add("@fldSupplierTerms", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@fldSupplierExcludeExport", SqlDbType.Bit)
        Return scCommand
    End Function

    ''' <summary>
    ''' Rows pair on the key. A matched row is updated only when its __MODIFIED__ flag is set, and
    ''' with delete on, every row missing from #Source is removed.
    ''' </summary>
    Protected Shared Function CreateBulkMerge(blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbCrLf
        strSQL &= "MERGE INTO [Supplier] AS d" & vbCrLf & "USING [#Source] AS s" & vbCrLf & "ON (d.[fldSupplierCode] = s.[fldSupplierCode])" & vbCrLf
        If blnInsert Then
            strSQL &= "WHEN NOT MATCHED BY TARGET" & vbCrLf & "    THEN INSERT ([fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport])" & vbCrLf & "    VALUES (s.[fldSupplierCode], s.[fldSupplierName], s.[fldSupplierAddress], s.[fldSupplierCity], s.[fldSupplierPostCode], s.[fldSupplierTel], s.[fldSupplierFax], s.[fldSupplierEmail], s.[fldSupplierWeb], s.[fldSupplierABN], s.[fldSupplierContact1], s.[fldSupplierContact2], s.[fldSupplierActive], s.[fldSupplierState], s.[fldSupplierTerms], s.[fldSupplierExcludeExport])" & vbCrLf
        End If
        If blnDelete Then
            strSQL &= "WHEN NOT MATCHED BY SOURCE" & vbCrLf & "    THEN DELETE" & vbCrLf
        End If
        If blnUpdate Then
            strSQL &= "WHEN MATCHED AND [" & BULK_MERGE_MODIFIED_FLAG_FIELD & "] = 1" & vbCrLf & "    THEN UPDATE SET d.[fldSupplierName] = s.[fldSupplierName], d.[fldSupplierAddress] = s.[fldSupplierAddress], d.[fldSupplierCity] = s.[fldSupplierCity], d.[fldSupplierPostCode] = s.[fldSupplierPostCode], d.[fldSupplierTel] = s.[fldSupplierTel], d.[fldSupplierFax] = s.[fldSupplierFax], d.[fldSupplierEmail] = s.[fldSupplierEmail], d.[fldSupplierWeb] = s.[fldSupplierWeb], d.[fldSupplierABN] = s.[fldSupplierABN], d.[fldSupplierContact1] = s.[fldSupplierContact1], d.[fldSupplierContact2] = s.[fldSupplierContact2], d.[fldSupplierActive] = s.[fldSupplierActive], d.[fldSupplierState] = s.[fldSupplierState], d.[fldSupplierTerms] = s.[fldSupplierTerms], d.[fldSupplierExcludeExport] = s.[fldSupplierExcludeExport]" & vbCrLf
        End If
        strSQL &= "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbCrLf
        strSQL &= "SELECT * FROM @Output"
        Return New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
    End Function
#End Region

#Region "Selector Methods"
    Public Shared Function LoadAllActive(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsSupplier)
        Using scCommand As SqlCommand = CreateSelect(New String() {"[fldSupplierActive] = 1"}, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function
#End Region

End Class
