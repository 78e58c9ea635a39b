Imports System.Data.SqlClient
Imports System.ComponentModel

''' <summary>
''' One row of [SubOperation]. New objects are new, loaded ones are clean, and every setter but the
''' key's marks the record dirty. The shared Save moves a list through the temp table #Source.
''' </summary>
Public Class DbPcsSubOperation
    Implements INotifyPropertyChanged

    Public Const SQLTIMEOUT As Integer = 30
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

#Region "Fields"
    Private m_lngfldSubOperationID As Long
    Private m_dtfldSubOperationDate As Date
    Private m_decfldSubOperationWeight As Decimal
    Private m_shtfldOperatorCode As Short
    Private m_intfldProductTypeID As Integer
    Private m_lngfldSubOperationTransactionID As Nullable(Of Long)
    Private m_lngfldSubOperationKillNumber As Nullable(Of Long)
    Private m_lngfldSubOperationProductEAN As Nullable(Of Long)
    Private m_blnfldSubOperationProcessed As Nullable(Of Boolean)
    Private m_intfldSubOperationCount As Nullable(Of Integer)
    Private m_blnfldSubOperationExported As Nullable(Of Boolean)
    Private m_strfldSubOperationProductCode As String
    Private m_strSubOperationMachineName As String
    Private m_strSubOperationNotes As String

    Private m_blnIsNew As Boolean
    Private m_blnIsDirty As Boolean

    Public Shared ReadOnly EscapedSelectFields As String() = New String() {"[fldSubOperationID]", "[fldSubOperationDate]", "[fldSubOperationWeight]", "[fldOperatorCode]", "[fldProductTypeID]", "[fldSubOperationTransactionID]", "[fldSubOperationKillNumber]", "[fldSubOperationProductEAN]", "[fldSubOperationProcessed]", "[fldSubOperationCount]", "[fldSubOperationExported]", "[fldSubOperationProductCode]", "[SubOperationMachineName]", "[SubOperationNotes]"}
#End Region

#Region "Properties"

    Public Property fldSubOperationID As Long
        Get
            Return m_lngfldSubOperationID
        End Get
        Set(value As Long)
            If Object.Equals(m_lngfldSubOperationID, value) Then Return
            m_lngfldSubOperationID = value
            RaisePropertyChanged("fldSubOperationID")
        End Set
    End Property

    Public Property fldSubOperationDate As Date
        Get
            Return m_dtfldSubOperationDate
        End Get
        Set(value As Date)
            If Object.Equals(m_dtfldSubOperationDate, value) Then Return
            m_dtfldSubOperationDate = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldSubOperationDate")
        End Set
    End Property

    Public Property fldSubOperationWeight As Decimal
        Get
            Return m_decfldSubOperationWeight
        End Get
        Set(value As Decimal)
            If Object.Equals(m_decfldSubOperationWeight, value) Then Return
            m_decfldSubOperationWeight = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldSubOperationWeight")
        End Set
    End Property

    Public Property fldOperatorCode As Short
        Get
            Return m_shtfldOperatorCode
        End Get
        Set(value As Short)
            If Object.Equals(m_shtfldOperatorCode, value) Then Return
            m_shtfldOperatorCode = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldOperatorCode")
        End Set
    End Property

    Public Property fldProductTypeID As Integer
        Get
            Return m_intfldProductTypeID
        End Get
        Set(value As Integer)
            If Object.Equals(m_intfldProductTypeID, value) Then Return
            m_intfldProductTypeID = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldProductTypeID")
        End Set
    End Property

    Public Property fldSubOperationTransactionID As Nullable(Of Long)
        Get
            Return m_lngfldSubOperationTransactionID
        End Get
        Set(value As Nullable(Of Long))
            If Object.Equals(m_lngfldSubOperationTransactionID, value) Then Return
            m_lngfldSubOperationTransactionID = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldSubOperationTransactionID")
        End Set
    End Property

    Public Property fldSubOperationKillNumber As Nullable(Of Long)
        Get
            Return m_lngfldSubOperationKillNumber
        End Get
        Set(value As Nullable(Of Long))
            If Object.Equals(m_lngfldSubOperationKillNumber, value) Then Return
            m_lngfldSubOperationKillNumber = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldSubOperationKillNumber")
        End Set
    End Property

    Public Property fldSubOperationProductEAN As Nullable(Of Long)
        Get
            Return m_lngfldSubOperationProductEAN
        End Get
        Set(value As Nullable(Of Long))
            If Object.Equals(m_lngfldSubOperationProductEAN, value) Then Return
            m_lngfldSubOperationProductEAN = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldSubOperationProductEAN")
        End Set
    End Property

    Public Property fldSubOperationProcessed As Nullable(Of Boolean)
        Get
            Return m_blnfldSubOperationProcessed
        End Get
        Set(value As Nullable(Of Boolean))
            If Object.Equals(m_blnfldSubOperationProcessed, value) Then Return
            m_blnfldSubOperationProcessed = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldSubOperationProcessed")
        End Set
    End Property

    Public Property fldSubOperationCount As Nullable(Of Integer)
        Get
            Return m_intfldSubOperationCount
        End Get
        Set(value As Nullable(Of Integer))
            If Object.Equals(m_intfldSubOperationCount, value) Then Return
            m_intfldSubOperationCount = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldSubOperationCount")
        End Set
    End Property

    Public Property fldSubOperationExported As Nullable(Of Boolean)
        Get
            Return m_blnfldSubOperationExported
        End Get
        Set(value As Nullable(Of Boolean))
            If Object.Equals(m_blnfldSubOperationExported, value) Then Return
            m_blnfldSubOperationExported = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldSubOperationExported")
        End Set
    End Property

    Public Property fldSubOperationProductCode As String
        Get
            Return m_strfldSubOperationProductCode
        End Get
        Set(value As String)
            If Object.Equals(m_strfldSubOperationProductCode, value) Then Return
            m_strfldSubOperationProductCode = value
            m_blnIsDirty = True
            RaisePropertyChanged("fldSubOperationProductCode")
        End Set
    End Property

    Public Property SubOperationMachineName As String
        Get
            Return m_strSubOperationMachineName
        End Get
        Set(value As String)
            If Object.Equals(m_strSubOperationMachineName, value) Then Return
            m_strSubOperationMachineName = value
            m_blnIsDirty = True
            RaisePropertyChanged("SubOperationMachineName")
        End Set
    End Property

    Public Property SubOperationNotes As String
        Get
            Return m_strSubOperationNotes
        End Get
        Set(value As String)
            If Object.Equals(m_strSubOperationNotes, value) Then Return
            m_strSubOperationNotes = value
            m_blnIsDirty = True
            RaisePropertyChanged("SubOperationNotes")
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
        m_lngfldSubOperationID = CType(drReader(0), Long)
        m_dtfldSubOperationDate = CType(drReader(1), Date)
        m_decfldSubOperationWeight = CType(drReader(2), Decimal)
        m_shtfldOperatorCode = CType(drReader(3), Short)
        m_intfldProductTypeID = CType(drReader(4), Integer)
        m_lngfldSubOperationTransactionID = If(drReader.IsDBNull(5), New Nullable(Of Long), CType(drReader(5), Long))
        m_lngfldSubOperationKillNumber = If(drReader.IsDBNull(6), New Nullable(Of Long), CType(drReader(6), Long))
        m_lngfldSubOperationProductEAN = If(drReader.IsDBNull(7), New Nullable(Of Long), CType(drReader(7), Long))
        m_blnfldSubOperationProcessed = If(drReader.IsDBNull(8), New Nullable(Of Boolean), CType(drReader(8), Boolean))
        m_intfldSubOperationCount = If(drReader.IsDBNull(9), New Nullable(Of Integer), CType(drReader(9), Integer))
        m_blnfldSubOperationExported = If(drReader.IsDBNull(10), New Nullable(Of Boolean), CType(drReader(10), Boolean))
        m_strfldSubOperationProductCode = If(drReader.IsDBNull(11), Nothing, CType(drReader(11), String))
        m_strSubOperationMachineName = If(drReader.IsDBNull(12), Nothing, CType(drReader(12), String))
        m_strSubOperationNotes = If(drReader.IsDBNull(13), Nothing, CType(drReader(13), String))
    End Sub

    ''' <summary>
    ''' A column whose ordinal is -1 is skipped and keeps its default.
    ''' </summary>
    Public Sub New(drReader As SqlDataReader, oOrdinals As Ordinals)
        If oOrdinals.FieldfldSubOperationID > -1 Then m_lngfldSubOperationID = CType(drReader(oOrdinals.FieldfldSubOperationID), Long)
        If oOrdinals.FieldfldSubOperationDate > -1 Then m_dtfldSubOperationDate = CType(drReader(oOrdinals.FieldfldSubOperationDate), Date)
        If oOrdinals.FieldfldSubOperationWeight > -1 Then m_decfldSubOperationWeight = CType(drReader(oOrdinals.FieldfldSubOperationWeight), Decimal)
        If oOrdinals.FieldfldOperatorCode > -1 Then m_shtfldOperatorCode = CType(drReader(oOrdinals.FieldfldOperatorCode), Short)
        If oOrdinals.FieldfldProductTypeID > -1 Then m_intfldProductTypeID = CType(drReader(oOrdinals.FieldfldProductTypeID), Integer)
        If oOrdinals.FieldfldSubOperationTransactionID > -1 Then m_lngfldSubOperationTransactionID = If(drReader.IsDBNull(oOrdinals.FieldfldSubOperationTransactionID), New Nullable(Of Long), CType(drReader(oOrdinals.FieldfldSubOperationTransactionID), Long))
        If oOrdinals.FieldfldSubOperationKillNumber > -1 Then m_lngfldSubOperationKillNumber = If(drReader.IsDBNull(oOrdinals.FieldfldSubOperationKillNumber), New Nullable(Of Long), CType(drReader(oOrdinals.FieldfldSubOperationKillNumber), Long))
        If oOrdinals.FieldfldSubOperationProductEAN > -1 Then m_lngfldSubOperationProductEAN = If(drReader.IsDBNull(oOrdinals.FieldfldSubOperationProductEAN), New Nullable(Of Long), CType(drReader(oOrdinals.FieldfldSubOperationProductEAN), Long))
        If oOrdinals.FieldfldSubOperationProcessed > -1 Then m_blnfldSubOperationProcessed = If(drReader.IsDBNull(oOrdinals.FieldfldSubOperationProcessed), New Nullable(Of Boolean), CType(drReader(oOrdinals.FieldfldSubOperationProcessed), Boolean))
        If oOrdinals.FieldfldSubOperationCount > -1 Then m_intfldSubOperationCount = If(drReader.IsDBNull(oOrdinals.FieldfldSubOperationCount), New Nullable(Of Integer), CType(drReader(oOrdinals.FieldfldSubOperationCount), Integer))
        If oOrdinals.FieldfldSubOperationExported > -1 Then m_blnfldSubOperationExported = If(drReader.IsDBNull(oOrdinals.FieldfldSubOperationExported), New Nullable(Of Boolean), CType(drReader(oOrdinals.FieldfldSubOperationExported), Boolean))
        If oOrdinals.FieldfldSubOperationProductCode > -1 Then m_strfldSubOperationProductCode = If(drReader.IsDBNull(oOrdinals.FieldfldSubOperationProductCode), Nothing, CType(drReader(oOrdinals.FieldfldSubOperationProductCode), String))
        If oOrdinals.FieldSubOperationMachineName > -1 Then m_strSubOperationMachineName = If(drReader.IsDBNull(oOrdinals.FieldSubOperationMachineName), Nothing, CType(drReader(oOrdinals.FieldSubOperationMachineName), String))
        If oOrdinals.FieldSubOperationNotes > -1 Then m_strSubOperationNotes = If(drReader.IsDBNull(oOrdinals.FieldSubOperationNotes), Nothing, CType(drReader(oOrdinals.FieldSubOperationNotes), String))
    End Sub
#End Region

#Region "Helper Classes"

    Public NotInheritable Class Ordinals
        Public FieldfldSubOperationID As Integer
        Public FieldfldSubOperationDate As Integer
        Public FieldfldSubOperationWeight As Integer
        Public FieldfldOperatorCode As Integer
        Public FieldfldProductTypeID As Integer
        Public FieldfldSubOperationTransactionID As Integer
        Public FieldfldSubOperationKillNumber As Integer
        Public FieldfldSubOperationProductEAN As Integer
        Public FieldfldSubOperationProcessed As Integer
        Public FieldfldSubOperationCount As Integer
        Public FieldfldSubOperationExported As Integer
        Public FieldfldSubOperationProductCode As Integer
        Public FieldSubOperationMachineName As Integer
        Public FieldSubOperationNotes As Integer

        Public Sub New(drReader As SqlDataReader, Optional strFieldPrefix As String = Nothing)
            Dim lstFields As New List(Of String)
            For intField As Integer = 0 To drReader.FieldCount - 1
                lstFields.Add(drReader.GetName(intField).ToLower())
            Next
            Me.FieldfldSubOperationID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSubOperationID").ToLower())
            Me.FieldfldSubOperationDate = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSubOperationDate").ToLower())
            Me.FieldfldSubOperationWeight = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSubOperationWeight").ToLower())
            Me.FieldfldOperatorCode = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldOperatorCode").ToLower())
            Me.FieldfldProductTypeID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldProductTypeID").ToLower())
            Me.FieldfldSubOperationTransactionID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSubOperationTransactionID").ToLower())
            Me.FieldfldSubOperationKillNumber = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSubOperationKillNumber").ToLower())
            Me.FieldfldSubOperationProductEAN = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSubOperationProductEAN").ToLower())
            Me.FieldfldSubOperationProcessed = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSubOperationProcessed").ToLower())
            Me.FieldfldSubOperationCount = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSubOperationCount").ToLower())
            Me.FieldfldSubOperationExported = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSubOperationExported").ToLower())
            Me.FieldfldSubOperationProductCode = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldSubOperationProductCode").ToLower())
            Me.FieldSubOperationMachineName = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "SubOperationMachineName").ToLower())
            Me.FieldSubOperationNotes = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "SubOperationNotes").ToLower())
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
        scCommand.Parameters(0).Value = m_dtfldSubOperationDate
        scCommand.Parameters(1).Value = m_decfldSubOperationWeight
        scCommand.Parameters(2).Value = m_shtfldOperatorCode
        scCommand.Parameters(3).Value = m_intfldProductTypeID
        scCommand.Parameters(4).Value = If(m_lngfldSubOperationTransactionID.HasValue, CType(m_lngfldSubOperationTransactionID.Value, Object), DBNull.Value)
        scCommand.Parameters(5).Value = If(m_lngfldSubOperationKillNumber.HasValue, CType(m_lngfldSubOperationKillNumber.Value, Object), DBNull.Value)
        scCommand.Parameters(6).Value = If(m_lngfldSubOperationProductEAN.HasValue, CType(m_lngfldSubOperationProductEAN.Value, Object), DBNull.Value)
        scCommand.Parameters(7).Value = If(m_blnfldSubOperationProcessed.HasValue, CType(m_blnfldSubOperationProcessed.Value, Object), DBNull.Value)
        scCommand.Parameters(8).Value = If(m_intfldSubOperationCount.HasValue, CType(m_intfldSubOperationCount.Value, Object), DBNull.Value)
        scCommand.Parameters(9).Value = If(m_blnfldSubOperationExported.HasValue, CType(m_blnfldSubOperationExported.Value, Object), DBNull.Value)
        scCommand.Parameters(10).Value = If(m_strfldSubOperationProductCode, DBNull.Value)
        scCommand.Parameters(11).Value = If(m_strSubOperationMachineName, DBNull.Value)
        scCommand.Parameters(12).Value = If(m_strSubOperationNotes, DBNull.Value)
    End Sub

    Protected Sub SetParamsUpdate(scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_lngfldSubOperationID
        scCommand.Parameters(1).Value = m_dtfldSubOperationDate
        scCommand.Parameters(2).Value = m_decfldSubOperationWeight
        scCommand.Parameters(3).Value = m_shtfldOperatorCode
        scCommand.Parameters(4).Value = m_intfldProductTypeID
        scCommand.Parameters(5).Value = If(m_lngfldSubOperationTransactionID.HasValue, CType(m_lngfldSubOperationTransactionID.Value, Object), DBNull.Value)
        scCommand.Parameters(6).Value = If(m_lngfldSubOperationKillNumber.HasValue, CType(m_lngfldSubOperationKillNumber.Value, Object), DBNull.Value)
        scCommand.Parameters(7).Value = If(m_lngfldSubOperationProductEAN.HasValue, CType(m_lngfldSubOperationProductEAN.Value, Object), DBNull.Value)
        scCommand.Parameters(8).Value = If(m_blnfldSubOperationProcessed.HasValue, CType(m_blnfldSubOperationProcessed.Value, Object), DBNull.Value)
        scCommand.Parameters(9).Value = If(m_intfldSubOperationCount.HasValue, CType(m_intfldSubOperationCount.Value, Object), DBNull.Value)
        scCommand.Parameters(10).Value = If(m_blnfldSubOperationExported.HasValue, CType(m_blnfldSubOperationExported.Value, Object), DBNull.Value)
        scCommand.Parameters(11).Value = If(m_strfldSubOperationProductCode, DBNull.Value)
        scCommand.Parameters(12).Value = If(m_strSubOperationMachineName, DBNull.Value)
        scCommand.Parameters(13).Value = If(m_strSubOperationNotes, DBNull.Value)
    End Sub

    Protected Sub SetRowMerge(drRow As DataRow)
        drRow(0) = m_lngfldSubOperationID
        drRow(1) = m_dtfldSubOperationDate
        drRow(2) = m_decfldSubOperationWeight
        drRow(3) = m_shtfldOperatorCode
        drRow(4) = m_intfldProductTypeID
        drRow(5) = If(m_lngfldSubOperationTransactionID.HasValue, CType(m_lngfldSubOperationTransactionID.Value, Object), DBNull.Value)
        drRow(6) = If(m_lngfldSubOperationKillNumber.HasValue, CType(m_lngfldSubOperationKillNumber.Value, Object), DBNull.Value)
        drRow(7) = If(m_lngfldSubOperationProductEAN.HasValue, CType(m_lngfldSubOperationProductEAN.Value, Object), DBNull.Value)
        drRow(8) = If(m_blnfldSubOperationProcessed.HasValue, CType(m_blnfldSubOperationProcessed.Value, Object), DBNull.Value)
        drRow(9) = If(m_intfldSubOperationCount.HasValue, CType(m_intfldSubOperationCount.Value, Object), DBNull.Value)
        drRow(10) = If(m_blnfldSubOperationExported.HasValue, CType(m_blnfldSubOperationExported.Value, Object), DBNull.Value)
        drRow(11) = If(m_strfldSubOperationProductCode, DBNull.Value)
        drRow(12) = If(m_strSubOperationMachineName, DBNull.Value)
        drRow(13) = If(m_strSubOperationNotes, DBNull.Value)
        drRow(14) = m_blnIsDirty
    End Sub
#End Region

#Region "Loaders"

    Public Shared Function LoadAll(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsSubOperation)
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    Public Shared Function LoadByID(lngfldSubOperationID As Long, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As DbPcsSubOperation
        Using scCommand As SqlCommand = CreateSelect(New String() {"[fldSubOperationID] = @fldSubOperationID"}, New SqlParameter() {CreateParam("@fldSubOperationID", SqlDbType.BigInt, lngfldSubOperationID)}, Nothing, scConnection, stTransaction)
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
                        If drReader.Read() Then fldSubOperationID = drReader(0)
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
    Public Shared Function Save(lstRecords As List(Of DbPcsSubOperation), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Changes
        Dim llstRecords As New LinkedList(Of DbPcsSubOperation)
        For Each oRecord As DbPcsSubOperation In lstRecords
            If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then llstRecords.AddLast(oRecord)
        Next
        Return BulkMerge(llstRecords.ToArray(), True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Creates #Source, uploads the records, merges them, then drops #Source. Inside a caller's
    ''' transaction the drop is skipped after a failure, which the rollback undoes.
    ''' </summary>
    Protected Shared Function BulkMerge(atRecords As DbPcsSubOperation(), blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As Changes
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

        For Each oRecord As DbPcsSubOperation In atRecords
            oRecord.m_blnIsNew = False
            oRecord.m_blnIsDirty = False
        Next
        Return oChanges
    End Function

    Protected Shared Function ProcessMerge(atRecords As DbPcsSubOperation(), scMerge As SqlCommand) As Changes
        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer
        Using drChanges As SqlDataReader = scMerge.ExecuteReader()
            Try
                While drChanges.Read()
                    ' A deleted row has no source row, so its index is NULL.
                    If Not drChanges.IsDBNull(2) Then atRecords(CInt(drChanges(2))).fldSubOperationID = drChanges(0)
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

    Protected Shared Sub UploadMergeRecordsToTemp(atRecords As DbPcsSubOperation(), scConnection As SqlConnection, stTransaction As SqlTransaction)
        Using dt As DataTable = CreateBulkMergeTable()
            Dim drRow As DataRow
            For Each oRecord As DbPcsSubOperation In atRecords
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
        Const strSQL As String = "CREATE TABLE [#Source] ([fldSubOperationID] BIGINT, [fldSubOperationDate] DATETIME, [fldSubOperationWeight] MONEY, [fldOperatorCode] SMALLINT, [fldProductTypeID] INT, [fldSubOperationTransactionID] BIGINT, [fldSubOperationKillNumber] BIGINT, [fldSubOperationProductEAN] BIGINT, [fldSubOperationProcessed] BIT, [fldSubOperationCount] INT, [fldSubOperationExported] BIT, [fldSubOperationProductCode] VARCHAR(MAX), [SubOperationMachineName] NVARCHAR(MAX), [SubOperationNotes] NVARCHAR(MAX), [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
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
        Dim dt As New DataTable("SubOperation")
        dt.Columns.Add("fldSubOperationID", GetType(Long))
        dt.Columns.Add("fldSubOperationDate", GetType(Date))
        dt.Columns.Add("fldSubOperationWeight", GetType(Decimal))
        dt.Columns.Add("fldOperatorCode", GetType(Short))
        dt.Columns.Add("fldProductTypeID", GetType(Integer))
        dt.Columns.Add("fldSubOperationTransactionID", GetType(Long))
        dt.Columns.Add("fldSubOperationKillNumber", GetType(Long))
        dt.Columns.Add("fldSubOperationProductEAN", GetType(Long))
        dt.Columns.Add("fldSubOperationProcessed", GetType(Boolean))
        dt.Columns.Add("fldSubOperationCount", GetType(Integer))
        dt.Columns.Add("fldSubOperationExported", GetType(Boolean))
        dt.Columns.Add("fldSubOperationProductCode", GetType(String))
        dt.Columns.Add("SubOperationMachineName", GetType(String))
        dt.Columns.Add("SubOperationNotes", GetType(String))
        dt.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        Return dt
    End Function
#End Region

#Region "Data access helper functions"

    Protected Shared Function LoadFromCommand(scCommand As SqlCommand) As DbPcsSubOperation
        Dim oRecord As DbPcsSubOperation = Nothing
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                If drReader.Read() Then oRecord = New DbPcsSubOperation(drReader)
            Finally
                drReader.Close()
            End Try
        End Using
        Return oRecord
    End Function

    Protected Shared Function LoadFromCommandList(scCommand As SqlCommand) As List(Of DbPcsSubOperation)
        Dim lstRecords As New List(Of DbPcsSubOperation)
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                While drReader.Read()
                    lstRecords.Add(New DbPcsSubOperation(drReader))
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
        strSQL &= String.Join(", ", EscapedSelectFields) & vbCrLf & "FROM [SubOperation]"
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
        Const strSQL As String = "DECLARE @Output TABLE([fldSubOperationID] BIGINT);" & vbCrLf & "INSERT INTO [SubOperation] ([fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes])" & vbCrLf & "OUTPUT INSERTED.[fldSubOperationID] INTO @Output" & vbCrLf & "VALUES (@fldSubOperationDate, @fldSubOperationWeight, @fldOperatorCode, @fldProductTypeID, @fldSubOperationTransactionID, @fldSubOperationKillNumber, @fldSubOperationProductEAN, @fldSubOperationProcessed, @fldSubOperationCount, @fldSubOperationExported, @fldSubOperationProductCode, @SubOperationMachineName, @SubOperationNotes);" & vbCrLf & "SELECT * FROM @Output"
        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@fldSubOperationDate", SqlDbType.DateTime)
        scCommand.Parameters.Add("@fldSubOperationWeight", SqlDbType.Money)
        scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt)
        scCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int)
        scCommand.Parameters.Add("@fldSubOperationTransactionID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldSubOperationKillNumber", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldSubOperationProductEAN", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldSubOperationProcessed", SqlDbType.Bit)
        scCommand.Parameters.Add("@fldSubOperationCount", SqlDbType.Int)
        scCommand.Parameters.Add("@fldSubOperationExported", SqlDbType.Bit)
        scCommand.Parameters.Add("@fldSubOperationProductCode", SqlDbType.VarChar)
        scCommand.Parameters.Add("@SubOperationMachineName", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@SubOperationNotes", SqlDbType.NVarChar)
        Return scCommand
    End Function

    Protected Shared Function CreateUpdate(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Const strSQL As String = "UPDATE [SubOperation]" & vbCrLf & "SET [fldSubOperationDate] = @fldSubOperationDate, [fldSubOperationWeight] = @fldSubOperationWeight, [fldOperatorCode] = @fldOperatorCode, [fldProductTypeID] = @fldProductTypeID, [fldSubOperationTransactionID] = @fldSubOperationTransactionID, [fldSubOperationKillNumber] = @fldSubOperationKillNumber, [fldSubOperationProductEAN] = @fldSubOperationProductEAN, [fldSubOperationProcessed] = @fldSubOperationProcessed, [fldSubOperationCount] = @fldSubOperationCount, [fldSubOperationExported] = @fldSubOperationExported, [fldSubOperationProductCode] = @fldSubOperationProductCode, [SubOperationMachineName] = @SubOperationMachineName, [SubOperationNotes] = @SubOperationNotes" & vbCrLf & "WHERE ([fldSubOperationID] = @fldSubOperationID)"
        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@fldSubOperationID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldSubOperationDate", SqlDbType.DateTime)
        scCommand.Parameters.Add("@fldSubOperationWeight", SqlDbType.Money)
        scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt)
        scCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int)
        scCommand.Parameters.Add("@fldSubOperationTransactionID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldSubOperationKillNumber", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldSubOperationProductEAN", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldSubOperationProcessed", SqlDbType.Bit)
        scCommand.Parameters.Add("@fldSubOperationCount", SqlDbType.Int)
        scCommand.Parameters.Add("@fldSubOperationExported", SqlDbType.Bit)
        scCommand.Parameters.Add("@fldSubOperationProductCode", SqlDbType.VarChar)
        scCommand.Parameters.Add("@SubOperationMachineName", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@SubOperationNotes", SqlDbType.NVarChar)
        Return scCommand
    End Function

    ''' <summary>
    ''' Rows pair on the key. A matched row is updated only when its __MODIFIED__ flag is set, and
    ''' with delete on, every row missing from #Source is removed.
    ''' </summary>
    Protected Shared Function CreateBulkMerge(blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "DECLARE @Output TABLE([fldSubOperationID] BIGINT, [__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbCrLf
        strSQL &= "MERGE INTO [SubOperation] AS d" & vbCrLf & "USING [#Source] AS s" & vbCrLf & "ON (d.[fldSubOperationID] = s.[fldSubOperationID])" & vbCrLf
        If blnInsert Then
            strSQL &= "WHEN NOT MATCHED BY TARGET" & vbCrLf & "    THEN INSERT ([fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes])" & vbCrLf & "    VALUES (s.[fldSubOperationDate], s.[fldSubOperationWeight], s.[fldOperatorCode], s.[fldProductTypeID], s.[fldSubOperationTransactionID], s.[fldSubOperationKillNumber], s.[fldSubOperationProductEAN], s.[fldSubOperationProcessed], s.[fldSubOperationCount], s.[fldSubOperationExported], s.[fldSubOperationProductCode], s.[SubOperationMachineName], s.[SubOperationNotes])" & vbCrLf
        End If
        If blnDelete Then
            strSQL &= "WHEN NOT MATCHED BY SOURCE" & vbCrLf & "    THEN DELETE" & vbCrLf
        End If
        If blnUpdate Then
            strSQL &= "WHEN MATCHED AND [" & BULK_MERGE_MODIFIED_FLAG_FIELD & "] = 1" & vbCrLf & "    THEN UPDATE SET d.[fldSubOperationDate] = s.[fldSubOperationDate], d.[fldSubOperationWeight] = s.[fldSubOperationWeight], d.[fldOperatorCode] = s.[fldOperatorCode], d.[fldProductTypeID] = s.[fldProductTypeID], d.[fldSubOperationTransactionID] = s.[fldSubOperationTransactionID], d.[fldSubOperationKillNumber] = s.[fldSubOperationKillNumber], d.[fldSubOperationProductEAN] = s.[fldSubOperationProductEAN], d.[fldSubOperationProcessed] = s.[fldSubOperationProcessed], d.[fldSubOperationCount] = s.[fldSubOperationCount], d.[fldSubOperationExported] = s.[fldSubOperationExported], d.[fldSubOperationProductCode] = s.[fldSubOperationProductCode], d.[SubOperationMachineName] = s.[SubOperationMachineName], d.[SubOperationNotes] = s.[SubOperationNotes]" & vbCrLf
        End If
        strSQL &= "OUTPUT INSERTED.[fldSubOperationID], $action, s.[__RecordIndex__] INTO @Output;" & vbCrLf
        strSQL &= "SELECT * FROM @Output"
        Return New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
    End Function
#End Region

#Region "Selector Methods"
    Public Shared Function LoadByTransactionID(lngTransactionID As Long, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsSubOperation)
        Using scCommand As SqlCommand = CreateSelect(New String() {"[fldSubOperationTransactionID] = @fldSubOperationTransactionID"}, New SqlParameter() {CreateParam("@fldSubOperationTransactionID", SqlDbType.BigInt, lngTransactionID)}, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function
#End Region

End Class
