' Represents one row of the SalesShift table as an in-memory record that tracks its own changes,
' and provides the single-row and bulk database operations for that table. The constructors fill
' the fields from a SqlDataReader, either by fixed column position or through an Ordinals lookup.
' The property setters mark the record dirty and raise PropertyChanged. Save inserts a new record
' or updates a dirty one, while the bulk methods stage rows in a #Source temp table on the
' caller's connection, run a MERGE or a join DELETE against it, and then drop it. All command
' builders share SQLTIMEOUT and join raw WHERE conditions with AND.
Imports System.Data.SqlClient
Imports System.ComponentModel

Partial Public Class DbPcsSalesShift
    Implements INotifyPropertyChanged

#Region "Constructors"
    ''' <summary>
    ''' A record built here is flagged new, so its first Save runs an INSERT and its ID stays 0
    ''' until the generated key is read back.
    ''' </summary>
    Public Sub New()
        m_blnIsNew = True
    End Sub
    ''' <summary>
    ''' Reads columns by fixed position, so the reader must return them in the order CreateSelect
    ''' lists them. The first five values are assigned without a DBNull check, so they must be
    ''' non-null, while Note and Exported map DBNull to Nothing. The record is left not new and not
    ''' dirty, so Save does nothing until a property changes.
    ''' </summary>
    Protected Sub New(ByVal drReader As SqlDataReader)
        m_lngfldSalesShiftID = drReader(0)
        m_dfldSalesShiftOpenDate = drReader(1)
        m_dfldSalesShiftCloseDate = drReader(2)
        m_blnfldSalesShiftClosed = drReader(3)
        m_strfldSalesShiftComputerName = drReader(4)
        m_strfldSalesShiftNote = If(drReader.IsDBNull(5), Nothing, drReader(5))
        m_blnfldSalesShiftExported = If(drReader.IsDBNull(6), CType(Nothing, Boolean?), CBool(drReader(6)))
    End Sub
    ''' <summary>
    ''' Each field is read only when its ordinal is not -1; a column absent from the reader leaves
    ''' that field at its type default. As with the positional constructor, the record counts as
    ''' existing and clean.
    ''' </summary>
    Public Sub New(ByVal drReader As SqlDataReader, ByVal oOrdinals As Ordinals)
        If oOrdinals.FieldfldSalesShiftID > -1 Then m_lngfldSalesShiftID = drReader(oOrdinals.FieldfldSalesShiftID)
        If oOrdinals.FieldfldSalesShiftOpenDate > -1 Then m_dfldSalesShiftOpenDate = drReader(oOrdinals.FieldfldSalesShiftOpenDate)
        If oOrdinals.FieldfldSalesShiftCloseDate > -1 Then m_dfldSalesShiftCloseDate = drReader(oOrdinals.FieldfldSalesShiftCloseDate)
        If oOrdinals.FieldfldSalesShiftClosed > -1 Then m_blnfldSalesShiftClosed = drReader(oOrdinals.FieldfldSalesShiftClosed)
        If oOrdinals.FieldfldSalesShiftComputerName > -1 Then m_strfldSalesShiftComputerName = drReader(oOrdinals.FieldfldSalesShiftComputerName)
        If oOrdinals.FieldfldSalesShiftNote > -1 Then m_strfldSalesShiftNote = If(drReader.IsDBNull(oOrdinals.FieldfldSalesShiftNote), Nothing, drReader(oOrdinals.FieldfldSalesShiftNote))
        If oOrdinals.FieldfldSalesShiftExported > -1 Then m_blnfldSalesShiftExported = If(drReader.IsDBNull(oOrdinals.FieldfldSalesShiftExported), CType(Nothing, Boolean?), CBool(drReader(oOrdinals.FieldfldSalesShiftExported)))
    End Sub
#End Region

#Region "Events"
    ''' <summary>
    ''' Raised by RaisePropertyChanged from each setter when a value actually changes, and also when
    ''' Save or ProcessMerge writes back a generated ID.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
#End Region

#Region "Fields/Properties"
    ''' <summary>
    ''' True only for records made with the parameterless constructor and not yet saved. Save checks
    ''' it to choose INSERT over UPDATE, and the instance Delete skips the database while it is set.
    ''' </summary>
    Private m_blnIsNew As Boolean
    ''' <summary>
    ''' Set by every setter except the ID setter. It is cleared after a successful Save or
    ''' BulkMerge, and in a bulk merge it becomes the flag that lets a matched row be updated.
    ''' </summary>
    Private m_blnIsDirty As Boolean

    ''' <summary>
    ''' The column order here is the same order CreateSelect selects and the positional constructor
    ''' reads, so the three must change together.
    ''' </summary>
    Public Shared ReadOnly EscapedSelectFields As String() = {"[fldSalesShiftID]", "[fldSalesShiftOpenDate]", "[fldSalesShiftCloseDate]", "[fldSalesShiftClosed]", "[fldSalesShiftComputerName]", "[fldSalesShiftNote]", "[fldSalesShiftExported]"}

    Private m_lngfldSalesShiftID As Long
    ''' <summary>
    ''' Unlike the other setters, this one leaves m_blnIsDirty alone, so changing only the ID does
    ''' not make Save send an UPDATE. Save and ProcessMerge use this setter to store keys generated
    ''' by the database.
    ''' </summary>
    Public Property fldSalesShiftID As Long
        Get
            Return m_lngfldSalesShiftID
        End Get
        Set(value As Long)
            If Not Object.Equals(m_lngfldSalesShiftID, value) Then
                m_lngfldSalesShiftID = value
                RaisePropertyChanged("fldSalesShiftID")
            End If
        End Set
    End Property

    Private m_dfldSalesShiftOpenDate As DateTime
    Public Property fldSalesShiftOpenDate As DateTime
        Get
            Return m_dfldSalesShiftOpenDate
        End Get
        Set(value As DateTime)
            ' Object.Equals compares the boxed values, so assigning the current value neither
            ' marks the record dirty nor raises PropertyChanged.
            If Not Object.Equals(m_dfldSalesShiftOpenDate, value) Then
                m_dfldSalesShiftOpenDate = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldSalesShiftOpenDate")
            End If
        End Set
    End Property

    Private m_dfldSalesShiftCloseDate As DateTime
    Public Property fldSalesShiftCloseDate As DateTime
        Get
            Return m_dfldSalesShiftCloseDate
        End Get
        Set(value As DateTime)
            If Not Object.Equals(m_dfldSalesShiftCloseDate, value) Then
                m_dfldSalesShiftCloseDate = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldSalesShiftCloseDate")
            End If
        End Set
    End Property

    Private m_blnfldSalesShiftClosed As Boolean
    Public Property fldSalesShiftClosed As Boolean
        Get
            Return m_blnfldSalesShiftClosed
        End Get
        Set(value As Boolean)
            If Not Object.Equals(m_blnfldSalesShiftClosed, value) Then
                m_blnfldSalesShiftClosed = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldSalesShiftClosed")
            End If
        End Set
    End Property

    Private m_strfldSalesShiftComputerName As String
    Public Property fldSalesShiftComputerName As String
        Get
            Return m_strfldSalesShiftComputerName
        End Get
        Set(value As String)
            If Not Object.Equals(m_strfldSalesShiftComputerName, value) Then
                m_strfldSalesShiftComputerName = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldSalesShiftComputerName")
            End If
        End Set
    End Property

    Private m_strfldSalesShiftNote As String
    Public Property fldSalesShiftNote As String
        Get
            Return m_strfldSalesShiftNote
        End Get
        Set(value As String)
            If Not Object.Equals(m_strfldSalesShiftNote, value) Then
                m_strfldSalesShiftNote = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldSalesShiftNote")
            End If
        End Set
    End Property

    Private m_blnfldSalesShiftExported As System.Nullable(Of Boolean)
    Public Property fldSalesShiftExported As System.Nullable(Of Boolean)
        Get
            Return m_blnfldSalesShiftExported
        End Get
        Set(value As System.Nullable(Of Boolean))
            ' For the nullable field, two empty values compare as equal, so setting Nothing over
            ' Nothing is ignored.
            If Not Object.Equals(m_blnfldSalesShiftExported, value) Then
                m_blnfldSalesShiftExported = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldSalesShiftExported")
            End If
        End Set
    End Property

#End Region

#Region "Methods"
    Protected Sub RaisePropertyChanged(ByVal strPropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))
    End Sub
    ''' <summary>
    ''' Positions 0 to 5 follow the order in which CreateInsert adds its parameters. For the note
    ''' and the nullable flag, If(CObj(...), DBNull.Value) turns Nothing or an empty Nullable into
    ''' DBNull, so SQL receives NULL.
    ''' </summary>
    Protected Sub SetParamsInsert(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_dfldSalesShiftOpenDate
        scCommand.Parameters(1).Value = m_dfldSalesShiftCloseDate
        scCommand.Parameters(2).Value = m_blnfldSalesShiftClosed
        scCommand.Parameters(3).Value = m_strfldSalesShiftComputerName
        scCommand.Parameters(4).Value = If(CObj(m_strfldSalesShiftNote), DBNull.Value)
        scCommand.Parameters(5).Value = If(CObj(m_blnfldSalesShiftExported), DBNull.Value)
    End Sub
    Protected Sub SetParamsUpdate(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_lngfldSalesShiftID
        scCommand.Parameters(1).Value = m_dfldSalesShiftOpenDate
        scCommand.Parameters(2).Value = m_dfldSalesShiftCloseDate
        scCommand.Parameters(3).Value = m_blnfldSalesShiftClosed
        scCommand.Parameters(4).Value = m_strfldSalesShiftComputerName
        scCommand.Parameters(5).Value = If(CObj(m_strfldSalesShiftNote), DBNull.Value)
        scCommand.Parameters(6).Value = If(CObj(m_blnfldSalesShiftExported), DBNull.Value)
    End Sub
    Protected Sub SetParamsDelete(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_lngfldSalesShiftID
    End Sub
    ''' <summary>
    ''' Fills one staging row by position: the seven table columns in EscapedSelectFields order,
    ''' then m_blnIsDirty as the eighth value for the merge's modified check. A new record sends ID
    ''' 0, because the Long field is never null.
    ''' </summary>
    Protected Sub SetRowMerge(ByVal drRow As DataRow)
        drRow(0) = m_lngfldSalesShiftID
        drRow(1) = m_dfldSalesShiftOpenDate
        drRow(2) = m_dfldSalesShiftCloseDate
        drRow(3) = m_blnfldSalesShiftClosed
        drRow(4) = m_strfldSalesShiftComputerName
        drRow(5) = If(CObj(m_strfldSalesShiftNote), DBNull.Value)
        drRow(6) = If(CObj(m_blnfldSalesShiftExported), DBNull.Value)
        drRow(7) = m_blnIsDirty
    End Sub
    ''' <summary>
    ''' Only the key is staged, matching the single-column #Source created by
    ''' CreateDeleteSourceTempTable.
    ''' </summary>
    Protected Sub SetRowDelete(ByVal drRow As DataRow)
        drRow(0) = m_lngfldSalesShiftID
    End Sub
#End Region

#Region "CRUD"

    ''' <summary>
    ''' CommandTimeout counts seconds, so each command may run 30 s.
    ''' </summary>
    Public Const SQLTIMEOUT As Integer = 30

    ''' <summary>
    ''' Builds SELECT COUNT(*) with no conditions, so the result counts every row in SalesShift. The
    ''' Object returned by ExecuteScalar is converted to Integer on return.
    ''' </summary>
    Public Shared Function GetCount(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Integer
        Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromScalar(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' With no conditions, no sort and no limit, this reads the whole table in whatever order the
    ''' server returns it.
    ''' </summary>
    Public Shared Function LoadAll(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As List(Of DbPcsSalesShift)
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Returns Nothing when no row has this ID, because LoadFromCommand only builds a record after
    ''' a successful Read.
    ''' </summary>
    Public Shared Function LoadByID(ByVal lngfldSalesShiftID As Long, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As DbPcsSalesShift
        Using scCommand As SqlCommand = CreateSelect({"[fldSalesShiftID] = @fldSalesShiftID"}, {CreateParam("@fldSalesShiftID", SqlDbType.BigInt, lngfldSalesShiftID)}, Nothing, scConnection, stTransaction)
            Return LoadFromCommand(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' This is a single round trip per record. When the record is new it inserts and reads back the
    ''' identity; when it exists and is dirty it updates; when it exists and is clean it sends
    ''' nothing. If a command throws, the flags are left as they were, so a retry repeats the same
    ''' action.
    ''' </summary>
    Public Sub Save(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)
        If m_blnIsNew Then
            Using scCommand As SqlCommand = CreateInsert(scConnection, stTransaction)

                SetParamsInsert(scCommand)

                ' The INSERT batch ends with SELECT * FROM @Output, so the first result row holds
                ' the generated fldSalesShiftID. Assigning it through the property raises
                ' PropertyChanged.
                Using drReader As SqlDataReader = scCommand.ExecuteReader
                    Try
                        If drReader.Read Then
                            fldSalesShiftID = drReader(0)
                        End If
                    Finally
                        drReader.Close()
                    End Try
                End Using

                ' Both flags are cleared only after the reader has been consumed, so the next Save
                ' goes down the update branch.
                m_blnIsNew = False
                m_blnIsDirty = False

            End Using
        Else
            If m_blnIsDirty Then
                Using scCommand As SqlCommand = CreateUpdate(scConnection, stTransaction)

                    SetParamsUpdate(scCommand)

                    scCommand.ExecuteNonQuery()

                    m_blnIsNew = False
                    m_blnIsDirty = False

                End Using
            End If
        End If
    End Sub

    ''' <summary>
    ''' A record that was never inserted is skipped. Afterwards the flags are not changed, so a
    ''' later Save on a deleted record would send an UPDATE that matches no row.
    ''' </summary>
    Public Sub Delete(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)
        If Not m_blnIsNew Then
            Using scCommand As SqlCommand = CreateDelete(scConnection, stTransaction)
                SetParamsDelete(scCommand)
                scCommand.ExecuteNonQuery()
            End Using
        End If
    End Sub

#End Region

#Region "CRUD optimized for multiple records"

    ''' <summary>
    ''' Stages only records that are new or dirty. Insert and update are enabled but delete is not,
    ''' so rows missing from the list are left in the table. An empty selection still creates and
    ''' drops the temp table and returns zero counts.
    ''' </summary>
    Public Shared Function Save(ByVal lstRecords As List(Of DbPcsSalesShift), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Changes
        Dim oRecord As DbPcsSalesShift
        Dim lstMerge As LinkedList(Of DbPcsSalesShift) = New LinkedList(Of DbPcsSalesShift)
        For Each oRecord In lstRecords
            If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then lstMerge.AddLast(oRecord)
        Next 'oRecord As DbPcsSalesShift
        Return BulkMerge(lstMerge.ToArray, True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Uploads every record with delete enabled and no partition fields. Rows in SalesShift whose
    ''' ID is absent from the list are deleted, while clean records are matched but left unchanged
    ''' because their modified flag is 0. For example, with the table holding IDs 1, 2 and 3 and a
    ''' list holding a clean 1, a dirty 2 and one new record, the result is Inserted 1, Updated 1,
    ''' Deleted 1.
    ''' </summary>
    Public Shared Function Sync(ByVal lstRecords As List(Of DbPcsSalesShift), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Changes
        Return BulkMerge(lstRecords.ToArray, True, True, True, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Unlike the instance Delete, new records are not filtered out. Their ID is 0, so they can
    ''' only match a table row whose ID is 0.
    ''' </summary>
    Public Shared Function Delete(ByVal lstRecords As List(Of DbPcsSalesShift), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Integer
        Return BulkDelete(lstRecords.ToArray, scConnection, stTransaction)
    End Function

#End Region

#Region "CRUD helpers"

    ''' <summary>
    ''' The order is fixed: create #Source, upload the records, run the MERGE, then drop #Source.
    ''' Any exception is held until the drop has been attempted and is then thrown again. The new
    ''' and dirty flags are cleared only for every record in atRecords, and only after the whole
    ''' operation succeeds.
    ''' </summary>
    Protected Shared Function BulkMerge(ByVal atRecords As DbPcsSalesShift(), ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Changes

        Dim ciChanges As Changes
        Dim exError As Exception = Nothing

        ' This runs outside the Try block, so if creating the temp table fails, the exception
        ' propagates at once and no drop is attempted.
        CreateMergeSourceTempTable(scConnection, stTransaction)

        Try

            UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)

            Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                ciChanges = ProcessMerge(atRecords, scMerge, scConnection, stTransaction)
            End Using

        Catch ex As Exception
            exError = ex
        Finally
            ' The drop runs on success, or on failure when no transaction was supplied. On a
            ' failure inside a caller's transaction it is skipped, and #Source stays on that
            ' connection.
            If exError Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try

        If exError IsNot Nothing Then Throw exError

        For Each oRecord As DbPcsSalesShift In atRecords
            oRecord.m_blnIsNew = False
            oRecord.m_blnIsDirty = False
        Next 'oRecord As DbPcsSalesShift

        Return ciChanges

    End Function

    ''' <summary>
    ''' Stages the IDs in #Source with SqlBulkCopy and then deletes every SalesShift row joined to
    ''' them. The value returned is the server's count of deleted rows, so an ID listed twice still
    ''' deletes only one row, and IDs with no matching row add nothing.
    ''' </summary>
    Protected Shared Function BulkDelete(ByVal atRecords As DbPcsSalesShift(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Integer

        Dim intDeleted As Integer
        Dim drRow As DataRow
        Dim exError As Exception = Nothing

        CreateDeleteSourceTempTable(scConnection, stTransaction)

        Try

            Using dtBulk As DataTable = CreateBulkDeleteTable()

                For Each oRecord As DbPcsSalesShift In atRecords
                    drRow = dtBulk.NewRow()
                    oRecord.SetRowDelete(drRow)
                    dtBulk.Rows.Add(drRow)
                Next 'oRecord As DbPcsSalesShift

                Using scBulkCopy As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    scBulkCopy.DestinationTableName = "#Source"
                    For Each oColumn As DataColumn In dtBulk.Columns
                        ' Columns are mapped by name rather than position, so each DataTable
                        ' column must share its name with a #Source column.
                        scBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(oColumn.ColumnName, oColumn.ColumnName))
                    Next 'oColumn As DataColumn
                    scBulkCopy.WriteToServer(dtBulk)
                End Using

            End Using

            Using scMerge As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                intDeleted = scMerge.ExecuteNonQuery()
            End Using

        Catch ex As Exception
            exError = ex
        Finally
            ' The same rule as in BulkMerge applies: the drop is skipped only when an error occurs
            ' while a transaction was supplied.
            If exError Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try

        If exError IsNot Nothing Then Throw exError

        Return intDeleted

    End Function

    ''' <summary>
    ''' Each output row holds the target ID, the $action text and the source row index. An index is
    ''' present for inserts and updates; for deletes there is no source row, so the index is NULL
    ''' and no record is touched. For example, a row (57, 'INSERT', 0) sets
    ''' atRecords(0).fldSalesShiftID to 57 and adds one to the insert count.
    ''' </summary>
    Protected Shared Function ProcessMerge(ByVal atRecords As DbPcsSalesShift(), ByVal scMerge As SqlCommand, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Changes

        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer

        Using drResults As SqlDataReader = scMerge.ExecuteReader()
            Try
                Do While drResults.Read()
                    If Not drResults.IsDBNull(2) Then atRecords(drResults(2)).fldSalesShiftID = drResults(0)
                    ' The action text is lowercased with ToLowerInvariant before comparison, so
                    ' the case in which the server reports it does not matter. Any other text is
                    ' not counted.
                    Select Case CStr(drResults(1)).ToLowerInvariant
                        Case "insert" : intInserted += 1
                        Case "update" : intUpdated += 1
                        Case "delete" : intDeleted += 1
                    End Select
                Loop
            Finally
                drResults.Close()
            End Try
        End Using

        Return New Changes(intInserted, intUpdated, intDeleted)

    End Function

    ''' <summary>
    ''' The rows are added in array order and __RecordIndex__ is an IDENTITY starting at 0.
    ''' ProcessMerge relies on each staged row's index being the record's position in atRecords.
    ''' </summary>
    Protected Shared Sub UploadMergeRecordsToTemp(ByVal atRecords As DbPcsSalesShift(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)

        Dim drRow As DataRow

        Using dtBulk As DataTable = CreateBulkMergeTable()

            For Each oRecord As DbPcsSalesShift In atRecords
                drRow = dtBulk.NewRow()
                oRecord.SetRowMerge(drRow)
                dtBulk.Rows.Add(drRow)
            Next 'oRecord As DbPcsSalesShift

            Using scBulkCopy As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                scBulkCopy.DestinationTableName = "#Source"
                For Each oColumn As DataColumn In dtBulk.Columns
                    scBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(oColumn.ColumnName, oColumn.ColumnName))
                Next 'oColumn As DataColumn
                scBulkCopy.WriteToServer(dtBulk)
            End Using

        End Using

    End Sub

    Protected Shared Sub CreateMergeSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)

        ' The __MODIFIED__ column is NOT NULL, so every uploaded row must supply the dirty flag.
        ' __RecordIndex__ is generated by the server, not uploaded.
        Dim strSql As String = "CREATE TABLE [#Source] (" _
            & "[fldSalesShiftID] BIGINT, " _
            & "[fldSalesShiftOpenDate] DATETIME, " _
            & "[fldSalesShiftCloseDate] DATETIME, " _
            & "[fldSalesShiftClosed] BIT, " _
            & "[fldSalesShiftComputerName] VARCHAR(MAX), " _
            & "[fldSalesShiftNote] VARCHAR(MAX), " _
            & "[fldSalesShiftExported] BIT, " _
            & "[__RecordIndex__] BIGINT IDENTITY(0, 1), " _
            & "[__MODIFIED__] BIT NOT NULL)"

        Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using

    End Sub

    ''' <summary>
    ''' Holds only the key, because the delete join compares nothing else.
    ''' </summary>
    Protected Shared Sub CreateDeleteSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)

        Dim strSql As String = "CREATE TABLE [#Source] (" _
            & "[fldSalesShiftID] BIGINT)"

        Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using

    End Sub

    ''' <summary>
    ''' A single drop serves both staging layouts, since both create the same temp table name.
    ''' </summary>
    Protected Shared Sub DropSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)

        Dim strSql As String = "DROP TABLE [#Source]"

        Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using

    End Sub

    Protected Shared Function LoadFromScalar(ByVal scCommand As SqlCommand) As Object
        Return scCommand.ExecuteScalar()
    End Function

    ''' <summary>
    ''' Only the first row is read, so a query that may match several rows returns the first one in
    ''' its ORDER BY. For LoadByTerminalAndOpen this is the open shift with the latest open date.
    ''' </summary>
    Protected Shared Function LoadFromCommand(ByVal scCommand As SqlCommand) As DbPcsSalesShift
        Dim oRecord As DbPcsSalesShift = Nothing
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                If drReader.Read() Then
                    oRecord = New DbPcsSalesShift(drReader)
                End If
            Finally
                drReader.Close()
            End Try
        End Using
        Return oRecord
    End Function

    ''' <summary>
    ''' Returns an empty list, never Nothing, when the query matches no rows.
    ''' </summary>
    Protected Shared Function LoadFromCommandList(ByVal scCommand As SqlCommand) As List(Of DbPcsSalesShift)
        Dim lstRecords As List(Of DbPcsSalesShift) = New List(Of DbPcsSalesShift)
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                Do While drReader.Read()
                    lstRecords.Add(New DbPcsSalesShift(drReader))
                Loop
            Finally
                drReader.Close()
            End Try
        End Using
        Return lstRecords
    End Function

    Protected Shared Function CreateParam(ByVal strName As String, ByVal sdtType As SqlDbType, ByVal objValue As Object) As SqlParameter
        Return New SqlParameter(strName, sdtType) With {.Value = objValue}
    End Function

    Protected Shared Function CreateCount(ByVal astrWhere As String(), ByVal aspParams As SqlParameter(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand

        Dim strSql As String = "SELECT COUNT(*)" & vbCrLf & "FROM [SalesShift]"

        If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then
            strSql = strSql & vbCrLf & "WHERE (" & String.Join(")" & vbCrLf & "AND (", astrWhere) & ")"
        End If

        Dim scCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
        scCommand.CommandTimeout = SQLTIMEOUT
        If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then
            scCommand.Parameters.AddRange(aspParams)
        End If

        Return scCommand

    End Function

    ''' <summary>
    ''' Passes a limit of -1, which CreateSelect treats as no TOP clause.
    ''' </summary>
    Protected Shared Function CreateSelect(ByVal astrWhere As String(), ByVal aspParams As SqlParameter(), ByVal astrSort As String(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)
    End Function

    Protected Shared Function CreateSelect(ByVal astrWhere As String(), ByVal aspParams As SqlParameter(), ByVal astrSort As String(), ByVal intLimit As Integer, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand

        Dim strSql As String

        ' Any negative limit leaves out TOP, while 0 gives TOP (0) and so returns no rows.
        If intLimit < 0 Then
            strSql = "SELECT "
        Else
            strSql = "SELECT TOP (" & CStr(intLimit) & ") "
        End If

        strSql &= "[fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported]" & vbCrLf & "FROM [SalesShift]"

        If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then
            strSql = strSql & vbCrLf & "WHERE (" & String.Join(")" & vbCrLf & "AND (", astrWhere) & ")"
        End If

        If astrSort IsNot Nothing AndAlso astrSort.Length > 0 Then
            ' The sort strings are joined with commas as given, so each one may carry ASC or DESC,
            ' as in "[fldSalesShiftOpenDate] DESC".
            strSql = strSql & vbCrLf & "ORDER BY " & String.Join(", ", astrSort)
        End If

        Dim scCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
        scCommand.CommandTimeout = SQLTIMEOUT
        If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then
            scCommand.Parameters.AddRange(aspParams)
        End If

        Return scCommand

    End Function

    Protected Shared Function CreateInsert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand

        ' OUTPUT goes into the @Output table variable and is then selected, because SQL Server
        ' rejects a bare OUTPUT clause on a table with enabled triggers.
        Dim strSql As String = "DECLARE @Output TABLE([fldSalesShiftID] BIGINT);" & vbCrLf _
            & "INSERT INTO [SalesShift] ([fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported])" & vbCrLf _
            & "OUTPUT INSERTED.[fldSalesShiftID] INTO @Output" & vbCrLf _
            & "VALUES (@fldSalesShiftOpenDate, @fldSalesShiftCloseDate, @fldSalesShiftClosed, @fldSalesShiftComputerName, @fldSalesShiftNote, @fldSalesShiftExported);" & vbCrLf _
            & "SELECT * FROM @Output"

        Dim scCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        ' The parameters are created without values; SetParamsInsert fills them by index, so their
        ' order here must match it.
        With scCommand.Parameters
            .Add("@fldSalesShiftOpenDate", SqlDbType.DateTime)
            .Add("@fldSalesShiftCloseDate", SqlDbType.DateTime)
            .Add("@fldSalesShiftClosed", SqlDbType.Bit)
            .Add("@fldSalesShiftComputerName", SqlDbType.VarChar)
            .Add("@fldSalesShiftNote", SqlDbType.VarChar)
            .Add("@fldSalesShiftExported", SqlDbType.Bit)
        End With 'scCommand.Parameters

        Return scCommand

    End Function

    ''' <summary>
    ''' Updates every column but the key, whatever has changed; a row whose ID no longer exists is
    ''' updated silently with zero rows affected.
    ''' </summary>
    Protected Shared Function CreateUpdate(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand

        Dim strSql As String = "UPDATE [SalesShift]" & vbCrLf _
            & "SET [fldSalesShiftOpenDate] = @fldSalesShiftOpenDate, [fldSalesShiftCloseDate] = @fldSalesShiftCloseDate, [fldSalesShiftClosed] = @fldSalesShiftClosed, [fldSalesShiftComputerName] = @fldSalesShiftComputerName, [fldSalesShiftNote] = @fldSalesShiftNote, [fldSalesShiftExported] = @fldSalesShiftExported" & vbCrLf _
            & "WHERE ([fldSalesShiftID] = @fldSalesShiftID)"

        Dim scCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        With scCommand.Parameters
            .Add("@fldSalesShiftID", SqlDbType.BigInt)
            .Add("@fldSalesShiftOpenDate", SqlDbType.DateTime)
            .Add("@fldSalesShiftCloseDate", SqlDbType.DateTime)
            .Add("@fldSalesShiftClosed", SqlDbType.Bit)
            .Add("@fldSalesShiftComputerName", SqlDbType.VarChar)
            .Add("@fldSalesShiftNote", SqlDbType.VarChar)
            .Add("@fldSalesShiftExported", SqlDbType.Bit)
        End With 'scCommand.Parameters

        Return scCommand

    End Function

    ''' <summary>
    ''' The statement affects at most the one row with that ID, and ExecuteNonQuery's count is not
    ''' checked by the instance Delete.
    ''' </summary>
    Protected Shared Function CreateDelete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand

        Dim strSql As String = "DELETE FROM [SalesShift]" & vbCrLf _
            & "WHERE [fldSalesShiftID] = @fldSalesShiftID"

        Dim scCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt)

        Return scCommand

    End Function

    ''' <summary>
    ''' Rows are matched on equal IDs, or on both IDs being NULL. Partition fields add equality
    ''' tests to the ON clause and restrict deletes to rows whose fields equal @-named parameters.
    ''' This builder adds no parameters, so a caller passing partition fields must supply them.
    ''' </summary>
    Protected Shared Function CreateBulkMerge(ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal astrPartitionFields As String(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand

        Dim strSql As String = "DECLARE @Output TABLE([fldSalesShiftID] BIGINT, [__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbCrLf _
            & "MERGE INTO [SalesShift] AS d" & vbCrLf _
            & "USING [#Source] AS s" & vbCrLf _
            & "ON (((d.[fldSalesShiftID] IS NOT NULL AND s.[fldSalesShiftID] IS NOT NULL AND d.[fldSalesShiftID] = s.[fldSalesShiftID]) OR (d.[fldSalesShiftID] IS NULL AND s.[fldSalesShiftID] IS NULL)))" & vbCrLf

        If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
            strSql = strSql & "AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField As String) "d." & EscapeSqlName(strField) & " = s." & EscapeSqlName(strField)).ToArray) & ")" & vbCrLf
        End If

        If blnInsert Then
            strSql &= "WHEN NOT MATCHED BY TARGET" & vbCrLf
            strSql &= "    THEN INSERT ([fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported])" & vbCrLf
            strSql &= "    VALUES (s.[fldSalesShiftOpenDate], s.[fldSalesShiftCloseDate], s.[fldSalesShiftClosed], s.[fldSalesShiftComputerName], s.[fldSalesShiftNote], s.[fldSalesShiftExported])" & vbCrLf
        End If

        ' Without partition fields, NOT MATCHED BY SOURCE covers every target row missing from
        ' #Source, which is how Sync removes the rows that are absent from its list.
        If blnDelete Then
            If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
                strSql = strSql & "WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField As String) "d." & EscapeSqlName(strField) & " = @" & strField).ToArray) & ")" & vbCrLf
            Else
                strSql &= "WHEN NOT MATCHED BY SOURCE" & vbCrLf
            End If
            strSql &= "    THEN DELETE" & vbCrLf
        End If

        ' Matched rows are rewritten only when their staged modified flag is 1, so clean records
        ' sent by Sync cause no update and produce no output row.
        If blnUpdate Then
            strSql = strSql & "WHEN MATCHED AND " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & vbCrLf
            strSql &= "    THEN UPDATE SET d.[fldSalesShiftOpenDate] = s.[fldSalesShiftOpenDate], d.[fldSalesShiftCloseDate] = s.[fldSalesShiftCloseDate], d.[fldSalesShiftClosed] = s.[fldSalesShiftClosed], d.[fldSalesShiftComputerName] = s.[fldSalesShiftComputerName], d.[fldSalesShiftNote] = s.[fldSalesShiftNote], d.[fldSalesShiftExported] = s.[fldSalesShiftExported]" & vbCrLf
        End If

        ' For a delete, INSERTED holds no row, so the output ID and __RecordIndex__ are NULL. The
        ' statement must end in a semicolon, because MERGE requires one.
        strSql &= "OUTPUT INSERTED.[fldSalesShiftID], $action, s.[__RecordIndex__] INTO @Output;" & vbCrLf
        strSql &= "SELECT * FROM @Output"

        Return New SqlCommand(strSql, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}

    End Function

    ''' <summary>
    ''' Uses the same ID-or-both-NULL match as the merge, joining SalesShift against the staged
    ''' keys.
    ''' </summary>
    Protected Shared Function CreateBulkDelete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand

        Dim strSql As String = "DELETE d" & vbCrLf _
            & "FROM [SalesShift] d" & vbCrLf _
            & "INNER JOIN [#Source] s ON (((d.[fldSalesShiftID] IS NOT NULL AND s.[fldSalesShiftID] IS NOT NULL AND d.[fldSalesShiftID] = s.[fldSalesShiftID]) OR (d.[fldSalesShiftID] IS NULL AND s.[fldSalesShiftID] IS NULL)))"

        Return New SqlCommand(strSql, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}

    End Function

    ''' <summary>
    ''' Wraps a name in brackets and doubles any closing bracket, so "a]b" becomes "[a]]b]".
    ''' </summary>
    Protected Shared Function EscapeSqlName(ByVal strName As String) As String
        Return "[" & strName.Replace("]", "]]") & "]"
    End Function

#End Region

#Region "Helper classes"

    ''' <summary>
    ''' Names the staging column that carries each record's dirty flag, which the merge's update
    ''' branch tests.
    ''' </summary>
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

    ''' <summary>
    ''' Maps each field to its column position in a reader, or to -1 when the reader has no such
    ''' column, for use with the ordinal-based constructor.
    ''' </summary>
    Public NotInheritable Class Ordinals
        Public FieldfldSalesShiftID As Integer
        Public FieldfldSalesShiftOpenDate As Integer
        Public FieldfldSalesShiftCloseDate As Integer
        Public FieldfldSalesShiftClosed As Integer
        Public FieldfldSalesShiftComputerName As Integer
        Public FieldfldSalesShiftNote As Integer
        Public FieldfldSalesShiftExported As Integer
        ''' <summary>
        ''' Names are compared in lowercase, so the lookup ignores case. A prefix selects aliased
        ''' columns in a joined query; for example, the prefix "s_" finds a column named
        ''' "S_FLDSALESSHIFTID". If two columns share a name, IndexOf picks the first.
        ''' </summary>
        Public Sub New(ByVal drReader As SqlDataReader, Optional ByVal strFieldPrefix As String = Nothing)
            Dim lstNames As List(Of String) = New List(Of String)
            For iField As Integer = 0 To drReader.FieldCount - 1
                lstNames.Add(drReader.GetName(iField).ToLower)
            Next 'iField As Integer
            FieldfldSalesShiftID = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldSalesShiftID").ToLower)
            FieldfldSalesShiftOpenDate = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldSalesShiftOpenDate").ToLower)
            FieldfldSalesShiftCloseDate = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldSalesShiftCloseDate").ToLower)
            FieldfldSalesShiftClosed = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldSalesShiftClosed").ToLower)
            FieldfldSalesShiftComputerName = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldSalesShiftComputerName").ToLower)
            FieldfldSalesShiftNote = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldSalesShiftNote").ToLower)
            FieldfldSalesShiftExported = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "fldSalesShiftExported").ToLower)
        End Sub
    End Class

    ''' <summary>
    ''' Holds the outcome counts of a bulk merge, as counted by ProcessMerge.
    ''' </summary>
    Public Structure Changes
        Public Total As Integer
        Public Inserted As Integer
        Public Updated As Integer
        Public Deleted As Integer
        Public Sub New(ByVal intInserted As Integer, ByVal intUpdated As Integer, ByVal intDeleted As Integer)
            ' Total is the sum of the three counts, so 2 inserted, 1 updated and 0 deleted give a
            ' Total of 3.
            Total = intInserted + intUpdated + intDeleted
            Inserted = intInserted
            Updated = intUpdated
            Deleted = intDeleted
        End Sub
    End Structure

#End Region

End Class
