Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Text
Imports Valtatia.Logging

''' <summary>
''' One instance maps one [PosLog] row. m_blnIsNew and m_blnIsDirty decide whether Save inserts,
''' updates or sends nothing, and whether the bulk Save includes the record.
''' </summary>
Public Class DbPcsPosLog
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' This is a haxx
    ''' </summary>
    Public Const SQLTIMEOUT As Integer = 30

    ''' <summary>
    '''     Provides member ordinals based on a data reader.
    ''' </summary>
    Public NotInheritable Class Ordinals
        ' Fields
        Public FieldPosLogID As Integer
        Public FieldPosLogTimestamp As Integer
        Public FieldPosLogSource As Integer
        Public FieldPosLogLevel As Integer
        Public FieldPosLogMessage As Integer
        Public FieldPosLogTag As Integer

        ' Methods
        Public Sub New(drReader As SqlDataReader, Optional strFieldPrefix As String = Nothing)
            Dim lstFields As New List(Of String)
            For i As Integer = 0 To drReader.FieldCount - 1
                lstFields.Add(drReader.GetName(i).ToLower())
            Next
            ' Names are lower-cased on both sides, so the lookup ignores case. IndexOf gives -1
            ' for a missing column and the first match for a duplicated one. A Nothing prefix
            ' counts as empty; prefix "x_" looks for "x_poslogid".
            Me.FieldPosLogID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "PosLogID").ToLower())
            Me.FieldPosLogTimestamp = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "PosLogTimestamp").ToLower())
            Me.FieldPosLogSource = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "PosLogSource").ToLower())
            Me.FieldPosLogLevel = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "PosLogLevel").ToLower())
            Me.FieldPosLogMessage = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "PosLogMessage").ToLower())
            Me.FieldPosLogTag = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "PosLogTag").ToLower())
        End Sub

    End Class

    ''' <summary>
    '''     Provides metrics related to bulk merge operations.
    ''' </summary>
    Public Structure Changes

        ' Methods
        Public Sub New(intInserted As Integer, intUpdated As Integer, intDeleted As Integer)
            ' Total is the sum of the three counts, so 3 inserted, 2 updated and 1 deleted give 6.
            Total = intInserted + intUpdated + intDeleted
            Inserted = intInserted
            Updated = intUpdated
            Deleted = intDeleted
        End Sub

        ' Fields
        Public Total As Integer
        Public Inserted As Integer
        Public Updated As Integer
        Public Deleted As Integer
    End Structure

    ''' <summary>
    '''     Defines the name used to flag modified DTO records in the temp table during bulk merge operations.
    ''' </summary>
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

    ' Fields
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Dim m_lngPosLogID As Long
    Dim m_dPosLogTimestamp As Date
    Dim m_strPosLogSource As String
    Dim m_intPosLogLevel As Integer
    Dim m_strPosLogMessage As String
    Dim m_strPosLogTag As String

    ''' <summary>
    '''     Escaped names of the fields selected for this Dto.
    ''' </summary>
    Public Shared ReadOnly EscapedSelectFields As String() = New String() {"[PosLogID]", "[PosLogTimestamp]", "[PosLogSource]", "[PosLogLevel]", "[PosLogMessage]", "[PosLogTag]"}

    ' Properties
    Public Property PosLogID As Long
        Get
            Return m_lngPosLogID
        End Get
        Set(ByVal objValue As Long)
            ' Changing the ID does not mark the record dirty, so an ID change on its own makes
            ' Save send no update. It still raises PropertyChanged, which also happens when an
            ' insert or merge writes the generated ID back.
            If Not Equals(m_lngPosLogID, objValue) Then
                m_lngPosLogID = objValue
                RaisePropertyChanged("PosLogID")
            End If
        End Set
    End Property

    Public Property PosLogTimestamp As Date
        Get
            Return m_dPosLogTimestamp
        End Get
        Set(ByVal objValue As Date)
            ' Setting an equal value does nothing: the record is not marked dirty and no event is
            ' raised. The same rule holds for every setter below.
            If Not Equals(m_dPosLogTimestamp, objValue) Then
                m_dPosLogTimestamp = objValue
                m_blnIsDirty = True
                RaisePropertyChanged("PosLogTimestamp")
            End If
        End Set
    End Property

    Public Property PosLogSource As String
        Get
            Return m_strPosLogSource
        End Get
        Set(ByVal objValue As String)
            If Not Equals(m_strPosLogSource, objValue) Then
                m_strPosLogSource = objValue
                m_blnIsDirty = True
                RaisePropertyChanged("PosLogSource")
            End If
        End Set
    End Property

    Public Property PosLogLevel As Integer
        Get
            Return m_intPosLogLevel
        End Get
        Set(ByVal objValue As Integer)
            If Not Equals(m_intPosLogLevel, objValue) Then
                m_intPosLogLevel = objValue
                m_blnIsDirty = True
                RaisePropertyChanged("PosLogLevel")
            End If
        End Set
    End Property

    Public Property PosLogMessage As String
        Get
            Return m_strPosLogMessage
        End Get
        Set(ByVal objValue As String)
            If Not Equals(m_strPosLogMessage, objValue) Then
                m_strPosLogMessage = objValue
                m_blnIsDirty = True
                RaisePropertyChanged("PosLogMessage")
            End If
        End Set
    End Property

    Public Property PosLogTag As String
        Get
            Return m_strPosLogTag
        End Get
        Set(ByVal objValue As String)
            If Not Equals(m_strPosLogTag, objValue) Then
                m_strPosLogTag = objValue
                m_blnIsDirty = True
                RaisePropertyChanged("PosLogTag")
            End If
        End Set
    End Property

    ''' <summary>
    '''     Defines whether this record has been persisted to the database or not.
    ''' </summary>
    Dim m_blnIsNew As Boolean

    ''' <summary>
    '''     Defines whether this record has been modified since it was instantiated or saved to the database.
    ''' </summary>
    Dim m_blnIsDirty As Boolean

    ' Methods
    Public Sub New()
        ' Only this constructor marks a record as new. Records built from a reader start as
        ' persisted and clean.
        m_blnIsNew = True
    End Sub

    ''' <summary>
    '''     Create an instance based on an open datareader (all values other than primary key are taken from the reader).
    ''' </summary>
    Protected Sub New(drReader As SqlDataReader)
        ' Reads by position, so it depends on the column order of the SELECT built in
        ' CreateSelect. Only [PosLogTag] may be NULL; a NULL in any of the other five columns
        ' makes its cast throw. The instance is neither new nor dirty, so Save sends nothing until
        ' a setter changes a value.
        Me.m_lngPosLogID = CLng(drReader(0))
        Me.m_dPosLogTimestamp = CDate(drReader(1))
        Me.m_strPosLogSource = CStr(drReader(2))
        Me.m_intPosLogLevel = CInt(drReader(3))
        Me.m_strPosLogMessage = CStr(drReader(4))
        Me.m_strPosLogTag = CStr(If(drReader.IsDBNull(5), Nothing, drReader(5)))
    End Sub

    ''' <summary>
    '''     Create an instance based on an open datareader (all values other than primary key are taken from the reader).
    ''' </summary>
    Public Sub New(drReader As SqlDataReader, oOrdinals As Ordinals)
        ' A column the reader lacks has ordinal -1 and is skipped, which leaves its field at the
        ' default: 0, Date.MinValue or Nothing. Only the tag is checked for NULL.
        If (oOrdinals.FieldPosLogID > -1) Then
            Me.m_lngPosLogID = CLng(drReader(oOrdinals.FieldPosLogID))
        End If
        If (oOrdinals.FieldPosLogTimestamp > -1) Then
            Me.m_dPosLogTimestamp = CDate(drReader(oOrdinals.FieldPosLogTimestamp))
        End If
        If (oOrdinals.FieldPosLogSource > -1) Then
            Me.m_strPosLogSource = CStr(drReader(oOrdinals.FieldPosLogSource))
        End If
        If (oOrdinals.FieldPosLogLevel > -1) Then
            Me.m_intPosLogLevel = CInt(drReader(oOrdinals.FieldPosLogLevel))
        End If
        If (oOrdinals.FieldPosLogMessage > -1) Then
            Me.m_strPosLogMessage = CStr(drReader(oOrdinals.FieldPosLogMessage))
        End If
        If (oOrdinals.FieldPosLogTag > -1) Then
            Me.m_strPosLogTag = CStr(If(drReader.IsDBNull(oOrdinals.FieldPosLogTag), Nothing, drReader(oOrdinals.FieldPosLogTag)))
        End If
    End Sub

    ''' <summary>
    '''     Raise the PropertyChanged event.
    ''' </summary>
    Protected Sub RaisePropertyChanged(strPropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))
    End Sub

    ''' <summary>
    '''     Sets parameters for a command that is going to be used to insert this Dto.
    ''' </summary>
    Protected Sub SetParamsInsert(scCommand As SqlCommand)
        ' Indices follow the Add order in CreateInsert. Only the tag is turned into DBNull; the
        ' other values are sent as held.
        scCommand.Parameters(0).Value = Me.m_dPosLogTimestamp
        scCommand.Parameters(1).Value = Me.m_strPosLogSource
        scCommand.Parameters(2).Value = Me.m_intPosLogLevel
        scCommand.Parameters(3).Value = Me.m_strPosLogMessage
        scCommand.Parameters(4).Value = If(Me.m_strPosLogTag, DBNull.Value)
    End Sub

    ''' <summary>
    '''     Set parameters for a command that is going to be used to update this Dto.
    ''' </summary>
    Protected Sub SetParamsUpdate(scCommand As SqlCommand)
        ' Index 0 is @PosLogID, the first parameter added in CreateUpdate; the rest follow the
        ' insert order shifted by one.
        scCommand.Parameters(0).Value = Me.m_lngPosLogID
        scCommand.Parameters(1).Value = Me.m_dPosLogTimestamp
        scCommand.Parameters(2).Value = Me.m_strPosLogSource
        scCommand.Parameters(3).Value = Me.m_intPosLogLevel
        scCommand.Parameters(4).Value = Me.m_strPosLogMessage
        scCommand.Parameters(5).Value = If(Me.m_strPosLogTag, DBNull.Value)
    End Sub

    ''' <summary>
    '''     Set parameters for a command that is going to be used to delete this Dto.
    ''' </summary>
    Protected Sub SetParamsDelete(scCommand As SqlCommand)
        scCommand.Parameters(0).Value = Me.m_lngPosLogID
    End Sub

    ''' <summary>
    '''     Set table row values for a datarow that is going to be merged into a bulk datatable.
    ''' </summary>
    Protected Sub SetRowMerge(drRow As DataRow)
        ' Positions follow CreateBulkMergeTable. Index 6 is the modified flag, which drives the
        ' WHEN MATCHED update branch.
        drRow(0) = Me.m_lngPosLogID
        drRow(1) = Me.m_dPosLogTimestamp
        drRow(2) = Me.m_strPosLogSource
        drRow(3) = Me.m_intPosLogLevel
        drRow(4) = Me.m_strPosLogMessage
        drRow(5) = If(Me.m_strPosLogTag, DBNull.Value)
        drRow(6) = Me.m_blnIsDirty
    End Sub

    ''' <summary>
    '''     Set table row values for a datarow that is going to be deleted from a bulk datatable.
    ''' </summary>
    Protected Sub SetRowDelete(drRow As DataRow)
        drRow(0) = Me.m_lngPosLogID
    End Sub

#Region "Select/Count"

    ''' <summary>
    '''     Returns the total number of records in this table.
    ''' </summary>
    Public Shared Function GetCount(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Integer
        Dim intResult As Integer
        Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            intResult = CInt(LoadFromScalar(scCommand))
        End Using
        Return intResult
    End Function

    ''' <summary>
    '''     Select all Dto records. Consider all paged implementations with optional filtering and sorting, etc, before
    '''     using this method.
    ''' </summary>
    Public Shared Function LoadAll(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsPosLog)
        Dim lstResult As List(Of DbPcsPosLog)
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            lstResult = LoadFromCommandList(scCommand)
        End Using
        Return lstResult
    End Function

    ''' <summary>
    '''     Select a single Dto record by a given id.
    ''' </summary>
    Public Shared Function LoadByID(lngPosLogID As Long, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As DbPcsPosLog
        Dim tResult As DbPcsPosLog
        ' Returns Nothing when no row has this ID.
        Using scCommand As SqlCommand = CreateSelect(New String() {"[PosLogID] = @PosLogID"}, New SqlParameter() {CreateParam("@PosLogID", SqlDbType.BigInt, lngPosLogID)}, Nothing, scConnection, stTransaction)
            tResult = LoadFromCommand(scCommand)
        End Using
        Return tResult
    End Function

#End Region

#Region "Manipulation"

    ''' <summary>
    '''     Save this record to the database.
    ''' </summary>
    Public Sub Save(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing)
        ' The new ID is read from the row the insert returns. If no row comes back, PosLogID keeps
        ' its current value, yet the record is still marked saved.
        If (Me.m_blnIsNew) Then
            Using scInsert As SqlCommand = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scInsert)
                Using drReader As SqlDataReader = scInsert.ExecuteReader()
                    Try
                        If (drReader.Read()) Then
                            Me.PosLogID = CLng(drReader(0))
                        End If
                    Finally
                        drReader.Close()
                    End Try
                End Using
                Me.m_blnIsNew = False
                Me.m_blnIsDirty = False
            End Using
        ElseIf (Me.m_blnIsDirty) Then
            ' Only a persisted record that is dirty reaches here. A clean persisted record sends
            ' no command.
            Using scUpdate As SqlCommand = CreateUpdate(scConnection, stTransaction)
                SetParamsUpdate(scUpdate)
                scUpdate.ExecuteNonQuery()
                Me.m_blnIsNew = False
                Me.m_blnIsDirty = False
            End Using
        End If
    End Sub

    ''' <summary>
    '''     Delete a record from the database.
    ''' </summary>
    Public Sub Delete(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing)
        ' A record never saved has no row, so nothing is sent. The new and dirty flags are left
        ' unchanged either way.
        If (Not Me.m_blnIsNew) Then
            Using scDelete As SqlCommand = CreateDelete(scConnection, stTransaction)
                SetParamsDelete(scDelete)
                scDelete.ExecuteNonQuery()
            End Using
        End If
    End Sub

#End Region

#Region "Bulk operations"

    ''' <summary>
    '''     This is the "good enough" bulk save implementation. It will only bulk merge the records that are new or have been
    '''     modified, none of the unnecessary time will be spent by sending and waiting for the check on e.g. unddeleted
    '''     records.
    ''' </summary>
    Public Shared Function Save(lstRecords As List(Of DbPcsPosLog), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Changes
        Dim ltRecords As New LinkedList(Of DbPcsPosLog)
        For Each tRecord As DbPcsPosLog In lstRecords
            If (tRecord.m_blnIsNew OrElse tRecord.m_blnIsDirty) Then
                ltRecords.AddLast(tRecord)
            End If
        Next
        ' Only new or dirty records are sent and no delete branch is built, so rows missing from
        ' the list stay in the table. An empty selection still creates, merges and drops the temp
        ' table and returns all-zero Changes. The list order becomes the array order that
        ' [__RecordIndex__] points back to.
        Return BulkMerge(ltRecords.ToArray(), True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    '''     This is the bulk save to end all saves, and the functionality I want the Dtos to exhibit. Of course it SUCKS for
    '''     large data sets and is overly greedy and thirsty in its nature upon first use, but hey, I don't need to think
    '''     anymore after I use this the first time! And besides - the most commonly used settings section has like... a few
    '''     entries. Heck, the next biggest set has only 10 or so. So I guess this is good enough for gov work. Now shoot me.
    ''' </summary>
    Public Shared Function Sync(lstRecords As List(Of DbPcsPosLog), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Changes
        ' Sends every record with the delete branch on. Rows whose IDs are not in the list are
        ' deleted, new records are inserted, dirty ones updated and clean ones left alone. An
        ' empty list deletes every row.
        Return BulkMerge(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
    End Function

    ''' <summary>
    '''     This is the "delete everything" implementation. It will only bulk delete the records that exist in the database
    '''     which can save traffic in cases where you were going to bulk save them anyway. Anyway. Deletes everything.
    ''' </summary>
    Public Shared Function Delete(lstRecords As List(Of DbPcsPosLog), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Integer
        ' Deletes by PosLogID alone and leaves each record's new and dirty flags as they are. A
        ' never-saved record has ID 0 and removes nothing unless a row with ID 0 exists. The
        ' return value is the number of rows removed; an ID listed twice still removes its row
        ' once.
        Return BulkDelete(lstRecords.ToArray(), scConnection, stTransaction)
    End Function

    ''' <summary>
    '''     Base bulk merge implementation.
    ''' </summary>
    Protected Shared Function BulkMerge(atRecords As DbPcsPosLog(), blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As Changes
        Dim chResult As Changes
        Dim oMergeEx As Exception = Nothing

        ' Should not be in a try/finally block because this is not cleaned in the finally, it gets dropped at the end of the transaction.
        CreateMergeSourceTempTable(scConnection, stTransaction)
        Try
            UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)
            Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                chResult = ProcessMerge(atRecords, scMerge, scConnection, stTransaction)
            End Using
        Catch ex As Exception
            ' The exception is held rather than rethrown at once, so the Finally block can tell
            ' whether the merge failed before it decides on the drop.
            oMergeEx = ex
        Finally
            ' Without a caller transaction the temp table is always dropped, on success or
            ' failure. When the merge fails inside a caller transaction the drop is skipped.
            ' [#Source] then goes away only if that transaction is rolled back, because its CREATE
            ' TABLE was part of it. If the caller carries on instead, [#Source] stays on the
            ' connection and the next bulk call there fails at CREATE TABLE.
            If (oMergeEx Is Nothing OrElse stTransaction Is Nothing) Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try
        If (oMergeEx IsNot Nothing) Then
            Throw oMergeEx
        Else
            ' Flags are cleared only after the merge and the drop both succeeded. They are cleared
            ' for every record passed in, including the unchanged ones that Sync sends.
            For Each dtoRecord As DbPcsPosLog In atRecords
                dtoRecord.m_blnIsNew = False
                dtoRecord.m_blnIsDirty = False
            Next
            Return chResult
        End If
    End Function

    ''' <summary>
    '''     Base bulk delete inplementation.
    ''' </summary>
    Protected Shared Function BulkDelete(atRecords As DbPcsPosLog(), scConnection As SqlConnection, stTransaction As SqlTransaction) As Integer
        Dim intDeleted As Integer
        Dim oDeleteEx As Exception = Nothing

        ' Should not be in a try/finally block because this is not cleaned in the finally, it gets dropped at the end of the transaction.
        CreateDeleteSourceTempTable(scConnection, stTransaction)

        Try
            Using dtRecords As DataTable = CreateBulkDeleteTable()
                Dim drRecord As DataRow
                For Each dtoRecord As DbPcsPosLog In atRecords
                    drRecord = dtRecords.NewRow()
                    dtoRecord.SetRowDelete(drRecord)
                    dtRecords.Rows.Add(drRecord)
                Next

                Using scBulkCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    scBulkCopy.DestinationTableName = "#Source"
                    For Each dcColumn As DataColumn In dtRecords.Columns
                        scBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                    Next
                    scBulkCopy.WriteToServer(dtRecords)
                End Using
            End Using

            Using scDelete As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                ' The count is the number of rows the join removed. IDs that are not in the table
                ' add nothing.
                intDeleted = scDelete.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            oDeleteEx = ex
        Finally
            If (oDeleteEx Is Nothing OrElse stTransaction Is Nothing) Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try

        If (oDeleteEx IsNot Nothing) Then
            Throw oDeleteEx
        Else
            Return intDeleted
        End If
    End Function

    ''' <summary>
    '''     Base implementator that sets up changes and links inserted record primary keys to their dto objects.
    ''' </summary>
    Protected Shared Function ProcessMerge(atRecords As DbPcsPosLog(), scMerge As SqlCommand, scConnection As SqlConnection, stTransaction As SqlTransaction) As Changes
        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer

        Using drChanges As SqlDataReader = scMerge.ExecuteReader()
            Try
                While (drChanges.Read())
                    ' 0 = PosLogID, 1 = Action, 2 = RecordIndex
                    If (Not drChanges.IsDBNull(2)) Then
                        ' Delete rows have a NULL index and are skipped. For an insert this writes
                        ' the generated ID to the record at that array position. For an update it
                        ' writes back the same ID, so the setter raises nothing.
                        atRecords(CInt(drChanges(2))).PosLogID = CLng(drChanges(0))
                    End If
                    ' Actions are compared lower-cased. Any other value is counted nowhere.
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

    ''' <summary>
    '''     Converts records to DataTable and pipes them into the server thus populating the temp table.
    ''' </summary>
    Protected Shared Sub UploadMergeRecordsToTemp(atRecords As DbPcsPosLog(), scConnection As SqlConnection, stTransaction As SqlTransaction)
        Using dtRecords As DataTable = CreateBulkMergeTable()
            Dim drRecord As DataRow
            For Each dtoRecord As DbPcsPosLog In atRecords
                drRecord = dtRecords.NewRow()
                dtoRecord.SetRowMerge(drRecord)
                dtRecords.Rows.Add(drRecord)
            Next

            Using scBulkCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                scBulkCopy.DestinationTableName = "#Source"
                ' Columns are mapped by name because the temp table has [__RecordIndex__] between
                ' [PosLogTag] and [__MODIFIED__]. Mapping by position would push the modified flag
                ' into the identity column and misalign the upload.
                For Each dcColumn As DataColumn In dtRecords.Columns
                    scBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                Next
                scBulkCopy.WriteToServer(dtRecords)
            End Using
        End Using
    End Sub

    ''' <summary>
    '''     Creates a temp table on the server that will be used to bulk merge Dtos.
    ''' </summary>
    Protected Shared Sub CreateMergeSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
        ' The server numbers rows in [__RecordIndex__] from 0 in upload order. A row's index
        ' therefore equals the position of its record in the array given to the bulk merge, and
        ' ProcessMerge relies on this to write generated IDs back. [__MODIFIED__] is NOT NULL, so
        ' every uploaded row must carry the dirty flag.
        Dim strSql As String = "CREATE TABLE [#Source] ([PosLogID] BIGINT, [PosLogTimestamp] DATETIME2(7), [PosLogSource] NVARCHAR(MAX), [PosLogLevel] INT, [PosLogMessage] NVARCHAR(MAX), [PosLogTag] NVARCHAR(MAX), [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
        Using scCreate As New SqlCommand(strSql, scConnection, stTransaction)
            ' CommandTimeout is counted in seconds, so 30 lets a command run 30 seconds.
            ' Every SqlCommand built in this class uses this value.
            scCreate.CommandTimeout = SQLTIMEOUT
            scCreate.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    '''     Creates a temp table on the server that will be used to bulk delete Dtos.
    ''' </summary>
    Protected Shared Sub CreateDeleteSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
        Dim strSql As String = "CREATE TABLE [#Source] ([PosLogID] BIGINT)"
        Using scCreate As New SqlCommand(strSql, scConnection, stTransaction)
            scCreate.CommandTimeout = SQLTIMEOUT
            scCreate.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    '''     Drops the temp table on the server upon success or rollback depending on the scenario in the parent method.
    ''' </summary>
    Protected Shared Sub DropSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
        Dim strSql As String = "DROP TABLE [#Source]"
        Using scDrop As New SqlCommand(strSql, scConnection, stTransaction)
            scDrop.CommandTimeout = SQLTIMEOUT
            scDrop.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    '''     Create an adequate datatable for bulk merge scenarios.
    ''' </summary>
    Protected Shared Function CreateBulkMergeTable() As DataTable
        ' These column names must match the temp table's names, because the bulk copy maps columns
        ' by name.
        Dim dtTable As New DataTable("PosLog")
        dtTable.Columns.Add("PosLogID", GetType(Long))
        dtTable.Columns.Add("PosLogTimestamp", GetType(Date))
        dtTable.Columns.Add("PosLogSource", GetType(String))
        dtTable.Columns.Add("PosLogLevel", GetType(Integer))
        dtTable.Columns.Add("PosLogMessage", GetType(String))
        dtTable.Columns.Add("PosLogTag", GetType(String))
        dtTable.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        Return dtTable
    End Function

    ''' <summary>
    '''     Create an adequate datatable for bulk delete scenarios.
    ''' </summary>
    Protected Shared Function CreateBulkDeleteTable() As DataTable
        Dim dtTable As New DataTable("PosLog")
        dtTable.Columns.Add("PosLogID", GetType(Long))
        Return dtTable
    End Function

#End Region

#Region "Helpers"

    ''' <summary>
    '''     Loads a constant designated by the query into a providerobject (not a dto instance).
    ''' </summary>
    Protected Shared Function LoadFromScalar(scCommand As SqlCommand) As Object
        Return scCommand.ExecuteScalar()
    End Function

    ''' <summary>
    '''     Load a single instance of the dto.
    ''' </summary>
    Protected Shared Function LoadFromCommand(scCommand As SqlCommand) As DbPcsPosLog
        Dim tRecord As DbPcsPosLog = Nothing
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                If (drReader.Read()) Then
                    tRecord = New DbPcsPosLog(drReader)
                End If
            Finally
                drReader.Close()
            End Try
        End Using
        Return tRecord
    End Function

    ''' <summary>
    '''     Load a list of dto instances.
    ''' </summary>
    Protected Shared Function LoadFromCommandList(scCommand As SqlCommand) As List(Of DbPcsPosLog)
        Dim lstRecords As New List(Of DbPcsPosLog)
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                While (drReader.Read())
                    lstRecords.Add(New DbPcsPosLog(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using
        Return lstRecords
    End Function

#End Region

#Region "Shared command definitions"

    ''' <summary>
    '''     Create a parameter.
    ''' </summary>
    Protected Shared Function CreateParam(strName As String, sdtType As SqlDbType, objValue As Object) As SqlParameter
        Return New SqlParameter(strName, sdtType) With {
            .Value = objValue
        }
    End Function

#End Region

#Region "SQL command definitions"

    ''' <summary>
    '''     Create a command to select the number of Dto records based on the given filter with the appropriate parameters.
    ''' </summary>
    Protected Shared Function CreateCount(astrWhere As String(), aspParams As SqlParameter(), scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim sbSql As New StringBuilder("SELECT COUNT(*)" & vbNewLine & "FROM [PosLog]")

        ' Add filters.
        If (astrWhere IsNot Nothing AndAlso astrWhere.Length > 0) Then
            ' Filters are wrapped and joined the same way as in CreateSelect.
            sbSql.Append(vbNewLine & "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")")
        End If

        ' Create command.
        Dim scCommand As New SqlCommand(sbSql.ToString(), scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }

        ' Set parameters.
        If (aspParams IsNot Nothing AndAlso aspParams.Length > 0) Then
            scCommand.Parameters.AddRange(aspParams)
        End If

        Return scCommand
    End Function

    ''' <summary>
    '''     Create a command to select Dto records based on the given filters (default (<c>NULL</c>) filters select all) and
    '''     optional sorting (default (<c>NULL</c>) sorting is undefined) with the appropriate parameters.
    ''' </summary>
    Protected Shared Function CreateSelect(astrWhere As String(), aspParams As SqlParameter(), astrSort As String(), scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)
    End Function

    ''' <summary>
    '''     Create a command to select Dto records based on the given filters (default (<c>NULL</c>) filters select all) and
    '''     optional sorting (default (<c>NULL</c>) sorting is undefined) with the appropriate parameters - and/or a LIMIT to
    '''     the number of records.
    ''' </summary>
    Protected Shared Function CreateSelect(astrWhere As String(), aspParams As SqlParameter(), astrSort As String(), intLimit As Integer, scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim sbSql As New StringBuilder(64)

        ' Add selectors.
        If (intLimit < 0) Then
            sbSql.Append("SELECT ")
        Else
            sbSql.Append("SELECT TOP (" & intLimit & ") ")
        End If
        ' The positional constructor and EscapedSelectFields assume this column order, so the
        ' three must change together.
        sbSql.Append("[PosLogID], [PosLogTimestamp], [PosLogSource], [PosLogLevel], [PosLogMessage], [PosLogTag]")
        sbSql.Append(vbNewLine & "FROM [PosLog]")

        ' Add filters.
        If (astrWhere IsNot Nothing AndAlso astrWhere.Length > 0) Then
            ' Each fragment is wrapped in parentheses and joined with AND, so {"a = 1", "b = 2"}
            ' gives WHERE (a = 1) AND (b = 2) over two lines. Fragments go in verbatim as SQL, so
            ' values belong in aspParams.
            sbSql.Append(vbNewLine & "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")")
        End If

        ' Add sorting.
        If (astrSort IsNot Nothing AndAlso astrSort.Length > 0) Then
            ' Sort terms are joined verbatim. Without them the row order is undefined.
            sbSql.Append(vbNewLine & "ORDER BY " & String.Join(", ", astrSort))
        End If

        ' Create command.
        Dim scCommand As New SqlCommand(sbSql.ToString(), scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }

        ' Set parameters.
        If (aspParams IsNot Nothing AndAlso aspParams.Length > 0) Then
            scCommand.Parameters.AddRange(aspParams)
        End If

        Return scCommand
    End Function

    ''' <summary>
    '''     Create a command to insert a record with the appropriate parameters.
    ''' </summary>
    Protected Shared Function CreateInsert(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim sbSql As New StringBuilder(64)

        ' The ID goes into a table variable and is selected afterwards, rather than sent straight
        ' out by OUTPUT. SQL Server rejects a bare OUTPUT clause on a table with enabled triggers,
        ' and this form works either way.
        sbSql.Append("DECLARE @Output TABLE([PosLogID] BIGINT);")
        sbSql.Append(vbNewLine & "INSERT INTO [PosLog] ([PosLogTimestamp], [PosLogSource], [PosLogLevel], [PosLogMessage], [PosLogTag])")
        sbSql.Append(vbNewLine & "OUTPUT INSERTED.[PosLogID] INTO @Output")
        sbSql.Append(vbNewLine & "VALUES (@PosLogTimestamp, @PosLogSource, @PosLogLevel, @PosLogMessage, @PosLogTag);")
        sbSql.Append(vbNewLine & "SELECT * FROM @Output")

        Dim scCommand As New SqlCommand(sbSql.ToString, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }
        scCommand.Parameters.Add("@PosLogTimestamp", SqlDbType.DateTime2)
        scCommand.Parameters.Add("@PosLogSource", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@PosLogLevel", SqlDbType.Int)
        scCommand.Parameters.Add("@PosLogMessage", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@PosLogTag", SqlDbType.NVarChar)
        Return scCommand
    End Function

    ''' <summary>
    '''     Create a command to update a record with the appropriate parameters.
    ''' </summary>
    Protected Shared Function CreateUpdate(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim sbSql As New StringBuilder(64)

        sbSql.Append("UPDATE [PosLog]")
        sbSql.Append(vbNewLine & "SET [PosLogTimestamp] = @PosLogTimestamp, [PosLogSource] = @PosLogSource, [PosLogLevel] = @PosLogLevel, [PosLogMessage] = @PosLogMessage, [PosLogTag] = @PosLogTag")
        sbSql.Append(vbNewLine & "WHERE ([PosLogID] = @PosLogID)")

        Dim scCommand As New SqlCommand(sbSql.ToString, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }
        scCommand.Parameters.Add("@PosLogID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@PosLogTimestamp", SqlDbType.DateTime2)
        scCommand.Parameters.Add("@PosLogSource", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@PosLogLevel", SqlDbType.Int)
        scCommand.Parameters.Add("@PosLogMessage", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@PosLogTag", SqlDbType.NVarChar)
        Return scCommand
    End Function

    ''' <summary>
    '''     Create a command to delete a record with the appropriate parameters.
    ''' </summary>
    Protected Shared Function CreateDelete(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim sbSql As New StringBuilder(64)

        sbSql.Append("DELETE FROM [PosLog]")
        sbSql.Append(vbNewLine & "WHERE [PosLogID] = @PosLogID")

        Dim scCommand As New SqlCommand(sbSql.ToString, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }
        scCommand.Parameters.Add("@PosLogID", SqlDbType.BigInt)
        Return scCommand
    End Function

    ''' <summary>
    '''     Create a command to bulk merge dtos from a temp table with the appropriate parameters.
    ''' </summary>
    Protected Shared Function CreateBulkMerge(blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, astrPartitionFields As String(), scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim sbSql As New StringBuilder(64)

        sbSql.Append("DECLARE @Output TABLE([PosLogID] BIGINT, [__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);")
        sbSql.Append(vbNewLine & "MERGE INTO [PosLog] AS d")
        sbSql.Append(vbNewLine & "USING [#Source] AS s")
        ' A new record carries PosLogID 0, not NULL, because the DataTable column is a Long. It
        ' therefore falls to WHEN NOT MATCHED BY TARGET and is inserted, unless a [PosLog] row
        ' with ID 0 exists, which it would match instead.
        sbSql.Append(vbNewLine & "ON (((d.[PosLogID] IS NOT NULL AND s.[PosLogID] IS NOT NULL AND d.[PosLogID] = s.[PosLogID]) OR (d.[PosLogID] IS NULL AND s.[PosLogID] IS NULL)))" & vbNewLine)
        If (astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0) Then
            sbSql.Append("AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField) "d." & EscapeSqlName(strField) & " = s." & EscapeSqlName(strField)).ToArray()) & ")" & vbNewLine)
        End If
        If (blnInsert) Then
            sbSql.Append("WHEN NOT MATCHED BY TARGET" & vbNewLine)
            sbSql.Append("    THEN INSERT ([PosLogTimestamp], [PosLogSource], [PosLogLevel], [PosLogMessage], [PosLogTag])" & vbNewLine)
            sbSql.Append("    VALUES (s.[PosLogTimestamp], s.[PosLogSource], s.[PosLogLevel], s.[PosLogMessage], s.[PosLogTag])" & vbNewLine)
        End If
        If (blnDelete) Then
            If (astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0) Then
                ' This branch refers to @<field> parameters that this method never adds, so the
                ' caller has to add them to the returned command. The bulk merges shown pass
                ' Nothing for the partition fields.
                sbSql.Append("WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField) "d." & EscapeSqlName(strField) & " = @" & strField).ToArray()) & ")" & vbNewLine)
            Else
                ' With no partition fields, every [PosLog] row whose ID is absent from [#Source]
                ' is deleted, so a Sync with an empty list empties the table.
                sbSql.Append("WHEN NOT MATCHED BY SOURCE" & vbNewLine)
            End If
            sbSql.Append("    THEN DELETE" & vbNewLine)
        End If
        If (blnUpdate) Then
            ' Only rows flagged as modified are updated. Matched rows that are not modified take
            ' no action and produce no OUTPUT row, so Changes does not count them.
            sbSql.Append("WHEN MATCHED AND " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & vbNewLine)
            sbSql.Append("    THEN UPDATE SET d.[PosLogTimestamp] = s.[PosLogTimestamp], d.[PosLogSource] = s.[PosLogSource], d.[PosLogLevel] = s.[PosLogLevel], d.[PosLogMessage] = s.[PosLogMessage], d.[PosLogTag] = s.[PosLogTag]" & vbNewLine)
        End If
        ' For a deleted row there is no inserted row and no source row, so [PosLogID] and
        ' [__RecordIndex__] come back NULL. $action yields INSERT, UPDATE or DELETE in upper case.
        ' OUTPUT goes into a table variable that is selected afterwards because SQL Server rejects
        ' a bare OUTPUT clause on a target with enabled triggers.
        sbSql.Append("OUTPUT INSERTED.[PosLogID], $action, s.[__RecordIndex__] INTO @Output;" & vbNewLine)
        sbSql.Append("SELECT * FROM @Output")

        Return New SqlCommand(sbSql.ToString, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }
    End Function

    ''' <summary>
    '''     Create a command to bulk delete dtos from a temp table with the appropriate parameters.
    ''' </summary>
    Protected Shared Function CreateBulkDelete(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim sbSql As New StringBuilder(64)

        sbSql.Append("DELETE d")
        sbSql.Append(vbNewLine & "FROM [PosLog] d")
        sbSql.Append(vbNewLine & "INNER JOIN [#Source] s ON (((d.[PosLogID] IS NOT NULL AND s.[PosLogID] IS NOT NULL AND d.[PosLogID] = s.[PosLogID]) OR (d.[PosLogID] IS NULL AND s.[PosLogID] IS NULL)))")

        Return New SqlCommand(sbSql.ToString, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }
    End Function

    ''' <summary>
    '''     Escapes a SQL identifier.
    ''' </summary>
    Protected Shared Function EscapeSqlName(strName As String) As String
        ' Closing brackets are doubled, so "a]b" becomes "[a]]b]".
        Return "[" & strName.Replace("]", "]]") & "]"
    End Function

#End Region

    Public Shared Sub DeleteOlderThan(dCutoff As Date, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing)

        ' The comparison is strict, so an entry stamped exactly at the cutoff is kept. WriteLog
        ' stamps entries with the server clock, so the cutoff is measured against server time.
        Dim strSql As String = "DELETE FROM [PosLog]" & vbNewLine & "WHERE [PosLogTimestamp] < @Cutoff"
        Using cmd As New SqlCommand(strSql, scConnection, stTransaction)
            cmd.CommandTimeout = DbPcsPosLog.SQLTIMEOUT
            cmd.Parameters.Add(DbPcsPosLog.CreateParam("@Cutoff", SqlDbType.DateTime2, dCutoff))
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Shared Sub WriteLog(strSource As String, strTag As String, llLevel As LogLevel, strMessage As String, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing)

        ' GETDATE() stamps the entry with the server's local clock, not the caller's. The new ID
        ' is not returned.
        Dim strSql As String = "INSERT INTO [PosLog] ([PosLogTimestamp], [PosLogSource], [PosLogLevel], [PosLogMessage], [PosLogTag])" & vbNewLine & "VALUES (GETDATE(), @PosLogSource, @PosLogLevel, @PosLogMessage, @PosLogTag)"
        Using cmd As New SqlCommand(strSql, scConnection, stTransaction)
            cmd.CommandTimeout = DbPcsPosLog.SQLTIMEOUT
            cmd.Parameters.Add(DbPcsPosLog.CreateParam("@PosLogSource", SqlDbType.NVarChar, strSource))
            cmd.Parameters.Add(DbPcsPosLog.CreateParam("@PosLogTag", SqlDbType.NVarChar, If(strTag, DBNull.Value)))
            ' The LogLevel is stored as its integer value.
            cmd.Parameters.Add(DbPcsPosLog.CreateParam("@PosLogLevel", SqlDbType.Int, llLevel))
            cmd.Parameters.Add(DbPcsPosLog.CreateParam("@PosLogMessage", SqlDbType.NVarChar, strMessage))
            cmd.ExecuteNonQuery()
        End Using
    End Sub

#Region "Async operations"

    ''' <summary>
    '''     Returns the total number of records in this table.
    ''' </summary>
    Public Shared Async Function GetCountAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        Dim intResult As Integer
        Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            intResult = CInt(Await LoadFromScalarAsync(scCommand))
        End Using
        Return intResult
    End Function

    ''' <summary>
    '''     Select all Dto records.
    ''' </summary>
    Public Shared Async Function LoadAllAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of List(Of DbPcsPosLog))
        Dim lstResult As List(Of DbPcsPosLog)
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            lstResult = Await LoadFromCommandListAsync(scCommand)
        End Using
        Return lstResult
    End Function

    ''' <summary>
    '''     Select a single Dto record by a given id.
    ''' </summary>
    Public Shared Async Function LoadByIDAsync(lngPosLogID As Long, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of DbPcsPosLog)
        Dim tResult As DbPcsPosLog
        Using scCommand As SqlCommand = CreateSelect(New String() {"[PosLogID] = @PosLogID"}, New SqlParameter() {CreateParam("@PosLogID", SqlDbType.BigInt, lngPosLogID)}, Nothing, scConnection, stTransaction)
            tResult = Await LoadFromCommandAsync(scCommand)
        End Using
        Return tResult
    End Function

    ''' <summary>
    '''     Save this record to the database.
    ''' </summary>
    Public Async Function SaveAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task
        If (Me.m_blnIsNew) Then
            Using scInsert As SqlCommand = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scInsert)
                Using drReader As SqlDataReader = Await scInsert.ExecuteReaderAsync()
                    Try
                        If (Await drReader.ReadAsync()) Then
                            Me.PosLogID = CLng(drReader(0))
                        End If
                    Finally
                        drReader.Close()
                    End Try
                End Using
                Me.m_blnIsNew = False
                Me.m_blnIsDirty = False
            End Using
        ElseIf (Me.m_blnIsDirty) Then
            Using scUpdate As SqlCommand = CreateUpdate(scConnection, stTransaction)
                SetParamsUpdate(scUpdate)
                Await scUpdate.ExecuteNonQueryAsync()
                Me.m_blnIsNew = False
                Me.m_blnIsDirty = False
            End Using
        End If
    End Function

    ''' <summary>
    '''     Delete a record from the database.
    ''' </summary>
    Public Async Function DeleteAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task
        If (Not Me.m_blnIsNew) Then
            Using scDelete As SqlCommand = CreateDelete(scConnection, stTransaction)
                SetParamsDelete(scDelete)
                Await scDelete.ExecuteNonQueryAsync()
            End Using
        End If
    End Function

    ''' <summary>
    '''     Bulk merges only the records that are new or have been modified.
    ''' </summary>
    Public Shared Async Function SaveAsync(lstRecords As List(Of DbPcsPosLog), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
        Dim ltRecords As New LinkedList(Of DbPcsPosLog)
        For Each tRecord As DbPcsPosLog In lstRecords
            If (tRecord.m_blnIsNew OrElse tRecord.m_blnIsDirty) Then
                ltRecords.AddLast(tRecord)
            End If
        Next
        Return Await BulkMergeAsync(ltRecords.ToArray(), True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    '''     Bulk merges all records, deleting those that are not in the list.
    ''' </summary>
    Public Shared Async Function SyncAsync(lstRecords As List(Of DbPcsPosLog), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
        Return Await BulkMergeAsync(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
    End Function

    ''' <summary>
    '''     Bulk deletes the given records.
    ''' </summary>
    Public Shared Async Function DeleteAsync(lstRecords As List(Of DbPcsPosLog), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        Return Await BulkDeleteAsync(lstRecords.ToArray(), scConnection, stTransaction)
    End Function

    ''' <summary>
    '''     Base bulk merge implementation.
    ''' </summary>
    Protected Shared Async Function BulkMergeAsync(atRecords As DbPcsPosLog(), blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As Task(Of Changes)
        Dim chResult As Changes
        Dim oMergeEx As Exception = Nothing

        ' Same sequence as BulkMerge: create the temp table, upload, merge, then drop it unless a
        ' merge inside a caller transaction failed.
        Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)
        Try
            Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)
            Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                chResult = Await ProcessMergeAsync(atRecords, scMerge, scConnection, stTransaction)
            End Using
        Catch ex As Exception
            oMergeEx = ex
        Finally
            If (oMergeEx Is Nothing OrElse stTransaction Is Nothing) Then
                ' Visual Basic does not allow Await inside a Finally block, so the temp table is
                ' dropped here with the synchronous call, under the same rule as in BulkMerge.
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try
        If (oMergeEx IsNot Nothing) Then
            Throw oMergeEx
        Else
            For Each dtoRecord As DbPcsPosLog In atRecords
                dtoRecord.m_blnIsNew = False
                dtoRecord.m_blnIsDirty = False
            Next
            Return chResult
        End If
    End Function

    ''' <summary>
    '''     Base bulk delete inplementation.
    ''' </summary>
    Protected Shared Async Function BulkDeleteAsync(atRecords As DbPcsPosLog(), scConnection As SqlConnection, stTransaction As SqlTransaction) As Task(Of Integer)
        Dim intDeleted As Integer
        Dim oDeleteEx As Exception = Nothing

        Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)

        Try
            Using dtRecords As DataTable = CreateBulkDeleteTable()
                Dim drRecord As DataRow
                For Each dtoRecord As DbPcsPosLog In atRecords
                    drRecord = dtRecords.NewRow()
                    dtoRecord.SetRowDelete(drRecord)
                    dtRecords.Rows.Add(drRecord)
                Next

                Using scBulkCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    scBulkCopy.DestinationTableName = "#Source"
                    For Each dcColumn As DataColumn In dtRecords.Columns
                        scBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                    Next
                    Await scBulkCopy.WriteToServerAsync(dtRecords)
                End Using
            End Using

            Using scDelete As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                intDeleted = Await scDelete.ExecuteNonQueryAsync()
            End Using
        Catch ex As Exception
            oDeleteEx = ex
        Finally
            If (oDeleteEx Is Nothing OrElse stTransaction Is Nothing) Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try

        If (oDeleteEx IsNot Nothing) Then
            Throw oDeleteEx
        Else
            Return intDeleted
        End If
    End Function

    ''' <summary>
    '''     Base implementator that sets up changes and links inserted record primary keys to their dto objects.
    ''' </summary>
    Protected Shared Async Function ProcessMergeAsync(atRecords As DbPcsPosLog(), scMerge As SqlCommand, scConnection As SqlConnection, stTransaction As SqlTransaction) As Task(Of Changes)
        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer

        Using drChanges As SqlDataReader = Await scMerge.ExecuteReaderAsync()
            Try
                While (Await drChanges.ReadAsync())
                    ' 0 = PosLogID, 1 = Action, 2 = RecordIndex
                    If (Not drChanges.IsDBNull(2)) Then
                        ' As in ProcessMerge, only insert and update rows carry an index back to
                        ' the array.
                        atRecords(CInt(drChanges(2))).PosLogID = CLng(drChanges(0))
                    End If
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

    ''' <summary>
    '''     Converts records to DataTable and pipes them into the server thus populating the temp table.
    ''' </summary>
    Protected Shared Async Function UploadMergeRecordsToTempAsync(atRecords As DbPcsPosLog(), scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
        Using dtRecords As DataTable = CreateBulkMergeTable()
            Dim drRecord As DataRow
            For Each dtoRecord As DbPcsPosLog In atRecords
                drRecord = dtRecords.NewRow()
                dtoRecord.SetRowMerge(drRecord)
                dtRecords.Rows.Add(drRecord)
            Next

            Using scBulkCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                scBulkCopy.DestinationTableName = "#Source"
                For Each dcColumn As DataColumn In dtRecords.Columns
                    scBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                Next
                Await scBulkCopy.WriteToServerAsync(dtRecords)
            End Using
        End Using
    End Function

    ''' <summary>
    '''     Creates a temp table on the server that will be used to bulk merge Dtos.
    ''' </summary>
    Protected Shared Async Function CreateMergeSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
        Dim strSql As String = "CREATE TABLE [#Source] ([PosLogID] BIGINT, [PosLogTimestamp] DATETIME2(7), [PosLogSource] NVARCHAR(MAX), [PosLogLevel] INT, [PosLogMessage] NVARCHAR(MAX), [PosLogTag] NVARCHAR(MAX), [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
        Using scCreate As New SqlCommand(strSql, scConnection, stTransaction)
            scCreate.CommandTimeout = SQLTIMEOUT
            Await scCreate.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    '''     Creates a temp table on the server that will be used to bulk delete Dtos.
    ''' </summary>
    Protected Shared Async Function CreateDeleteSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
        Dim strSql As String = "CREATE TABLE [#Source] ([PosLogID] BIGINT)"
        Using scCreate As New SqlCommand(strSql, scConnection, stTransaction)
            scCreate.CommandTimeout = SQLTIMEOUT
            Await scCreate.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    '''     Drops the temp table on the server.
    ''' </summary>
    Protected Shared Async Function DropSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
        Dim strSql As String = "DROP TABLE [#Source]"
        Using scDrop As New SqlCommand(strSql, scConnection, stTransaction)
            scDrop.CommandTimeout = SQLTIMEOUT
            Await scDrop.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    '''     Loads a constant designated by the query into a providerobject (not a dto instance).
    ''' </summary>
    Protected Shared Async Function LoadFromScalarAsync(scCommand As SqlCommand) As Task(Of Object)
        Return Await scCommand.ExecuteScalarAsync()
    End Function

    ''' <summary>
    '''     Load a single instance of the dto.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandAsync(scCommand As SqlCommand) As Task(Of DbPcsPosLog)
        Dim tRecord As DbPcsPosLog = Nothing
        Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync()
            Try
                If (Await drReader.ReadAsync()) Then
                    tRecord = New DbPcsPosLog(drReader)
                End If
            Finally
                drReader.Close()
            End Try
        End Using
        Return tRecord
    End Function

    ''' <summary>
    '''     Load a list of dto instances.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandListAsync(scCommand As SqlCommand) As Task(Of List(Of DbPcsPosLog))
        Dim lstRecords As New List(Of DbPcsPosLog)
        Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync()
            Try
                While (Await drReader.ReadAsync())
                    lstRecords.Add(New DbPcsPosLog(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using
        Return lstRecords
    End Function

#End Region
End Class
