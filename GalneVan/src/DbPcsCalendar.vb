' Maps rows of the Calendar table to change-tracked objects and moves them to and from SQL Server
' through ADO.NET. Each object holds one row's five columns plus new and dirty flags. Setters mark
' the object dirty and raise PropertyChanged, and the single-record Save picks INSERT or UPDATE
' from those flags. Loads go through CreateSelect, whose fixed column order the reader constructor
' reads by position. Bulk save, sync and delete stage records in the session temp table #Source
' with SqlBulkCopy, run one MERGE or DELETE join against it, map output rows back to records by
' upload position, then drop the table; each synchronous path has an Async twin with the same
' steps.
Option Explicit On
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports Valtatia.Logging

''
''/// <summary>
''///   Provides access to database table: Calendar
''/// </summary>
''
Public Class DbPcsCalendar
    Implements INotifyPropertyChanged
    '
    Public Const SQLTIMEOUT As Integer = 30 'Timeout in sec
    '
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__" ' If this string occurs at in a field name, it will conflict.
    '
    Private m_intCalendarID As Int32
    ''' <summary>
    ''' Column values of one Calendar row. A record built by the public parameterless constructor
    ''' keeps CalendarID at 0 until Save, SaveAsync or a bulk merge writes back the identity the
    ''' database assigned.
    ''' </summary>
    Private m_dCalendarDate As Date
    Private m_strName As String
    Private m_blnIsPublicHoliday As Boolean
    ''' <summary>
    ''' Nothing here stands for SQL NULL. Every writer converts it to DBNull.Value, and both reader
    ''' constructors turn DBNull back into Nothing.
    ''' </summary>
    Private m_strCalendarType As String
    '
    Private m_blnIsNew As Boolean
    ''' <summary>
    ''' m_blnIsNew makes Save choose INSERT over UPDATE and stops Delete from sending a statement.
    ''' m_blnIsDirty is set by every setter except CalendarID's and is uploaded as the __MODIFIED__
    ''' flag, so a bulk merge updates only changed rows. Both flags are cleared after a successful
    ''' save or merge.
    ''' </summary>
    Private m_blnIsDirty As Boolean
    '
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    '
    Public Shared ReadOnly EscapedSelectFields As String() = {"[CalendarID]", "[CalendarDate]", "[Name]", "[IsPublicHoliday]", "[CalendarType]"}
    '
    Public Property CalendarID As Int32
        Get
            Return m_intCalendarID
        End Get
        Set(Value As Int32)
            ' Object.Equals compares the boxed values, so assigning the current ID raises no
            ' event. This setter leaves m_blnIsDirty alone, so changing only the key does not make
            ' Save issue an UPDATE.
            If Not [Object].Equals(m_intCalendarID, Value) Then
                m_intCalendarID = Value
                RaisePropertyChanged("CalendarID")
            End If
        End Set
    End Property

    Public Property CalendarDate As Date
        Get
            Return m_dCalendarDate
        End Get
        Set(Value As Date)
            ' The record is marked dirty and the event raised only on a real change, so
            ' re-assigning the same date keeps an unchanged record out of Save and the bulk Save
            ' wrappers.
            If Not [Object].Equals(m_dCalendarDate, Value) Then
                m_dCalendarDate = Value
                m_blnIsDirty = True
                RaisePropertyChanged("CalendarDate")
            End If
        End Set
    End Property

    Public Property Name As String
        Get
            Return m_strName
        End Get
        Set(Value As String)
            ' A change from Nothing to an empty string counts as a change, because
            ' Object.Equals(Nothing, "") is False.
            If Not [Object].Equals(m_strName, Value) Then
                m_strName = Value
                m_blnIsDirty = True
                RaisePropertyChanged("Name")
            End If
        End Set
    End Property

    Public Property IsPublicHoliday As Boolean
        Get
            Return m_blnIsPublicHoliday
        End Get
        Set(Value As Boolean)
            If Not [Object].Equals(m_blnIsPublicHoliday, Value) Then
                m_blnIsPublicHoliday = Value
                m_blnIsDirty = True
                RaisePropertyChanged("IsPublicHoliday")
            End If
        End Set
    End Property

    Public Property CalendarType As String
        Get
            Return m_strCalendarType
        End Get
        Set(Value As String)
            If Not [Object].Equals(m_strCalendarType, Value) Then
                m_strCalendarType = Value
                m_blnIsDirty = True
                RaisePropertyChanged("CalendarType")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only records made this way start with m_blnIsNew set. Records built from a data reader start
    ''' not new and not dirty, so they are updated rather than inserted.
    ''' </summary>
    Public Sub New()
        ' Set the fixed info here when we create a new record
        m_blnIsNew = True
    End Sub

    ''' <summary>
    ''' Reads columns by position 0 to 4, so it must only see readers from commands built by
    ''' CreateSelect. That SELECT lists CalendarID, CalendarDate, Name, IsPublicHoliday and
    ''' CalendarType in this order. Changing that list without changing these reads assigns values
    ''' to the wrong fields.
    ''' </summary>
    Protected Sub New(drReader As SqlDataReader)
        ' Do direct reads for performance
        m_intCalendarID = CInt(drReader(0))
        m_dCalendarDate = CDate(drReader(1))
        m_strName = CStr(drReader(2))
        m_blnIsPublicHoliday = CBool(drReader(3))
        ' These fields may be considered optional, and may not be included in the select
        m_strCalendarType = If(drReader.IsDBNull(4), Nothing, CStr(drReader(4)))
    End Sub

    ''' <summary>
    ''' Handles readers whose column order is not fixed, such as joins or other SELECT lists. An
    ''' ordinal of -1 means the column was absent, and that field keeps its default value. The
    ''' record starts neither new nor dirty.
    ''' </summary>
    Public Sub New(drReader As SqlDataReader, oOrdinals As Ordinals)
        ' These fields are required for all upserts
        If oOrdinals.FieldCalendarID > -1 Then m_intCalendarID = CInt(drReader(oOrdinals.FieldCalendarID))
        If oOrdinals.FieldCalendarDate > -1 Then m_dCalendarDate = CDate(drReader(oOrdinals.FieldCalendarDate))
        If oOrdinals.FieldName > -1 Then m_strName = CStr(drReader(oOrdinals.FieldName))
        If oOrdinals.FieldIsPublicHoliday > -1 Then m_blnIsPublicHoliday = CBool(drReader(oOrdinals.FieldIsPublicHoliday))
        ' These fields may be considered optional, and may not be included in the select
        If oOrdinals.FieldCalendarType > -1 Then m_strCalendarType = If(drReader.IsDBNull(oOrdinals.FieldCalendarType), Nothing, CStr(drReader(oOrdinals.FieldCalendarType)))
    End Sub

    ''' <summary>
    ''' Every setter calls this after storing the field, so handlers already see the new value when
    ''' they read the property.
    ''' </summary>
    Protected Sub RaisePropertyChanged(strPropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))
    End Sub

    ''' <summary>
    ''' Parameters are set by index, so the order must match the Add calls in CreateInsert:
    ''' CalendarDate, Name, IsPublicHoliday, CalendarType. The ID is not sent because the database
    ''' assigns it.
    ''' </summary>
    Protected Sub SetParamsInsert(scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_dCalendarDate
        scCommand.Parameters(1).Value = m_strName
        scCommand.Parameters(2).Value = m_blnIsPublicHoliday
        scCommand.Parameters(3).Value = If(m_strCalendarType, DBNull.Value)
    End Sub

    Protected Sub SetParamsUpdate(scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_intCalendarID
        scCommand.Parameters(1).Value = m_dCalendarDate
        scCommand.Parameters(2).Value = m_strName
        scCommand.Parameters(3).Value = m_blnIsPublicHoliday
        scCommand.Parameters(4).Value = If(m_strCalendarType, DBNull.Value)
    End Sub

    Protected Sub SetParamsDelete(scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_intCalendarID
    End Sub

    ''' <summary>
    ''' Fills a row of the table from CreateBulkMergeTable by position. Column 5 is the __MODIFIED__
    ''' flag that the MERGE's WHEN MATCHED clause tests, so clean records are uploaded without being
    ''' updated.
    ''' </summary>
    Protected Sub SetRowMerge(drRow As DataRow)
        drRow(0) = m_intCalendarID
        drRow(1) = m_dCalendarDate
        drRow(2) = m_strName
        drRow(3) = m_blnIsPublicHoliday
        drRow(4) = If(m_strCalendarType, DBNull.Value)
        drRow(5) = m_blnIsDirty
    End Sub

    Protected Sub SetRowDelete(drRow As DataRow)
        drRow(0) = m_intCalendarID
    End Sub

    ''' <summary>
    ''' Builds an unfiltered COUNT(*) and casts the scalar result. An empty table yields 0.
    ''' </summary>
    Public Shared Function GetCount(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Int32
        Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return CInt(LoadFromScalar(scCommand))
        End Using
    End Function

    ''' <summary>
    ''' Returns an empty list, not Nothing, when the table has no rows.
    ''' </summary>
    Public Shared Function LoadAll(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsCalendar)
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' The ID is passed as a typed parameter rather than concatenated into the WHERE text. Returns
    ''' Nothing when no row has that ID.
    ''' </summary>
    Public Shared Function LoadByID(intCalendarID As Int32, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As DbPcsCalendar
        Using scCommand As SqlCommand = CreateSelect({"[CalendarID] = @CalendarID"}, {CreateParam("@CalendarID", SqlDbType.Int, intCalendarID)}, Nothing, scConnection, stTransaction)
            Return LoadFromCommand(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' New records are inserted and receive their generated ID, and dirty loaded records are
    ''' updated. Clean loaded records cause no round trip at all.
    ''' </summary>
    Public Sub Save(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing)
        If m_blnIsNew Then
            ' Inserts must be done in a synchronous way in order to determine keys
            Using scCommand As SqlCommand = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scCommand)
                ' CreateInsert's batch ends with SELECT * FROM @Output, so the first column of the
                ' first row holds the new identity.
                Using drReader As SqlDataReader = scCommand.ExecuteReader
                    Try
                        If drReader.Read Then
                            ' Assigned through the property, so listeners are told of the
                            ' CalendarID change; this does not mark the record dirty.
                            CalendarID = CInt(drReader(0))
                        End If
                    Finally
                        drReader.Close()
                    End Try
                End Using
                ' These lines run only after the reader closes without an exception, so a failed
                ' INSERT leaves the record new and a retry inserts again. They also run when no
                ' row came back, in which case the ID is left unchanged.
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        ElseIf m_blnIsDirty Then
            ' The UPDATE writes all four non-key columns, whichever of them changed, and matches
            ' the row on the current CalendarID.
            Using scCommand As SqlCommand = CreateUpdate(scConnection, stTransaction)
                SetParamsUpdate(scCommand)
                scCommand.ExecuteNonQuery()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        End If
    End Sub

    ''' <summary>
    ''' A record that was never saved has no row, so nothing is sent. The row is matched on
    ''' CalendarID alone.
    ''' </summary>
    Public Sub Delete(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing)
        If Not m_blnIsNew Then
            Using scCommand As SqlCommand = CreateDelete(scConnection, stTransaction)
                SetParamsDelete(scCommand)
                scCommand.ExecuteNonQuery()
            End Using
        End If
    End Sub


    '
    ' The following BulkMerge wrappers select which rows to upsert or delete
    '

    Public Shared Function Save(lstRecords As List(Of DbPcsCalendar), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Changes
        ' This wrapper is safe to use when merging new records.
        Dim lstSave As New LinkedList(Of DbPcsCalendar)
        ' Only new or dirty records are uploaded, so untouched records cost nothing. The merge
        ' output indexes refer to positions in lstSave's array, which holds the same objects, so
        ' generated IDs reach the right records.
        For Each oRecord As DbPcsCalendar In lstRecords
            If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then lstSave.AddLast(oRecord)
        Next
        ' Insert and update are enabled but delete is not, so table rows missing from the list
        ' survive. For example, two new records and one dirty record give Inserted 2, Updated 1,
        ' Total 3.
        Return BulkMerge(lstSave.ToArray, True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Uploads every record, clean or not, with delete enabled. No partition fields narrow the WHEN
    ''' NOT MATCHED BY SOURCE clause, so every Calendar row whose ID is not uploaded is deleted; an
    ''' empty list deletes every row.
    ''' </summary>
    Public Shared Function Sync(lstRecords As List(Of DbPcsCalendar), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Changes
        ' This wrapper is safe to use if given all records to sync in the table, and only those records.
        Return BulkMerge(lstRecords.ToArray, True, True, True, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Returns the affected row count from the DELETE join. This can be lower than the list size
    ''' when some IDs no longer exist, and an ID listed twice removes only one row. The records'
    ''' flags are not changed.
    ''' </summary>
    Public Shared Function Delete(lstRecords As List(Of DbPcsCalendar), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Integer
        Return BulkDelete(lstRecords.ToArray, scConnection, stTransaction)
    End Function


    '
    ' The following BulkMerge wrappers powers the above ones.
    '

    Protected Shared Function BulkMerge(atRecords As DbPcsCalendar(), blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As Changes
        ' Holds any failure so the Finally block can decide whether to drop #Source, and so the
        ' error is rethrown only after cleanup.
        Dim oException As Exception = Nothing
        ' Runs before the Try, so if #Source already exists in this session, CREATE TABLE throws
        ' and nothing else runs. #Source is session-scoped, so bulk calls on one connection must
        ' not overlap.
        CreateMergeSourceTempTable(scConnection, stTransaction)
        Try
            ' The upload must finish before the MERGE runs, because the MERGE reads #Source and
            ' the identity values assigned during the upload.
            UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)
            Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                ' Assigning to the function name sets its return value. Flags are cleared below
                ' only after this step succeeds.
                BulkMerge = ProcessMerge(atRecords, scMerge, scConnection, stTransaction)
            End Using
        Catch oEx As Exception
            oException = oEx
        Finally
            ' Without a transaction the table is always dropped. With a transaction it is dropped
            ' only on success; after a failure it stays in place until the transaction rolls back
            ' or the session ends.
            If oException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try
        If oException IsNot Nothing Then Throw oException
        ' Every uploaded record is marked not new and not dirty, including records the MERGE took
        ' no action on.
        For Each oRecord As DbPcsCalendar In atRecords
            oRecord.m_blnIsNew = False
            oRecord.m_blnIsDirty = False
        Next
    End Function

    ''' <summary>
    ''' Follows the same create, upload, run, drop order as BulkMerge. Here #Source holds only
    ''' CalendarID, and the result is the DELETE's affected row count.
    ''' </summary>
    Protected Shared Function BulkDelete(atRecords As DbPcsCalendar(), scConnection As SqlConnection, stTransaction As SqlTransaction) As Integer
        Dim oException As Exception = Nothing
        CreateDeleteSourceTempTable(scConnection, stTransaction)
        Try
            Using dtUpload As DataTable = CreateBulkDeleteTable
                For Each oRecord As DbPcsCalendar In atRecords
                    Dim drRow As DataRow = dtUpload.NewRow
                    oRecord.SetRowDelete(drRow)
                    dtUpload.Rows.Add(drRow)
                Next
                ' The bulk copy uses the caller's transaction, so the staged rows are visible to
                ' the DELETE that follows in the same transaction.
                Using scBulkCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    scBulkCopy.DestinationTableName = "#Source"
                    For Each oColumn As DataColumn In dtUpload.Columns
                        ' Columns are mapped by name, so the DataTable column names must match the
                        ' #Source columns created above.
                        scBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(oColumn.ColumnName, oColumn.ColumnName))
                    Next
                    scBulkCopy.WriteToServer(dtUpload)
                End Using
            End Using
            Using scDelete As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                ' Returning here still runs the Finally block, which drops #Source before the
                ' count reaches the caller.
                Return scDelete.ExecuteNonQuery()
            End Using
        Catch oEx As Exception
            oException = oEx
        Finally
            If oException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try
        If oException IsNot Nothing Then Throw oException
    End Function

    Protected Shared Function ProcessMerge(atRecords As DbPcsCalendar(), scMerge As SqlCommand, scConnection As SqlConnection, stTransaction As SqlTransaction) As Changes
        Dim intInserted As Integer, intUpdated As Integer, intDeleted As Integer
        Using drMerge As SqlDataReader = scMerge.ExecuteReader
            Try
                While drMerge.Read
                    ' Deleted rows have no source row, so their index is NULL and they map to no
                    ' record. For inserts and updates, the index is the record's position in
                    ' atRecords, because rows were uploaded in array order into an IDENTITY(0, 1)
                    ' column. Example: output row (57, INSERT, 2) sets atRecords(2).CalendarID to
                    ' 57.
                    If Not drMerge.IsDBNull(2) Then
                        atRecords(CInt(drMerge(2))).CalendarID = CInt(drMerge(0))
                    End If
                    ' $action yields INSERT, UPDATE or DELETE. Lowering it makes the comparison
                    ' case-independent, and any other value is not counted.
                    Select Case CStr(drMerge(1)).ToLowerInvariant
                        Case "insert" : intInserted += 1
                        Case "update" : intUpdated += 1
                        Case "delete" : intDeleted += 1
                    End Select
                End While
            Finally
                drMerge.Close()
            End Try
        End Using
        ' Counts come only from output rows, so matched records left unchanged appear in none of
        ' them.
        Return New Changes(intInserted, intUpdated, intDeleted)
    End Function

    ''' <summary>
    ''' Builds one DataTable row per record in array order and bulk copies the table into #Source.
    ''' __RecordIndex__ has no DataTable column, so the server fills it from the identity seed: 0
    ''' for the first record, 1 for the second, and so on.
    ''' </summary>
    Protected Shared Sub UploadMergeRecordsToTemp(atRecords As DbPcsCalendar(), scConnection As SqlConnection, stTransaction As SqlTransaction)
        Dim drRow As DataRow
        Using dtUpload As DataTable = CreateBulkMergeTable
            For Each oRecord As DbPcsCalendar In atRecords
                drRow = dtUpload.NewRow
                oRecord.SetRowMerge(drRow)
                dtUpload.Rows.Add(drRow)
            Next
            Using scBulkCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                scBulkCopy.DestinationTableName = "#Source"
                For Each oColumn As DataColumn In dtUpload.Columns
                    scBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(oColumn.ColumnName, oColumn.ColumnName))
                Next
                scBulkCopy.WriteToServer(dtUpload)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Column types mirror the parameter types used by CreateInsert and CreateUpdate. The
    ''' __MODIFIED__ name is written literally here and in the async copy, so renaming
    ''' BULK_MERGE_MODIFIED_FLAG_FIELD means changing both texts too.
    ''' </summary>
    Protected Shared Sub CreateMergeSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
        Const SQLCMD As String = "CREATE TABLE [#Source] (" & _
                                    "[CalendarID] INT, " & _
                                    "[CalendarDate] DATE, " & _
                                    "[Name] NVARCHAR(MAX), " & _
                                    "[IsPublicHoliday] BIT, " & _
                                    "[CalendarType] VARCHAR(MAX), " & _
                                    "[__RecordIndex__] BIGINT IDENTITY(0, 1), " & _
                                    "[__MODIFIED__] BIT NOT NULL" & _
                                ")"
        ' Runs on the caller's connection and transaction, so the local temp table is visible to
        ' the later bulk copy and MERGE in the same session.
        Using oCmd As New SqlCommand(SQLCMD, scConnection, stTransaction)
            oCmd.CommandTimeout = SQLTIMEOUT
            oCmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Delete staging needs only the key column.
    ''' </summary>
    Protected Shared Sub CreateDeleteSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
        Const SQLCMD As String = "CREATE TABLE [#Source] (" & _
                                    "[CalendarID] INT" & _
                                ")"
        Using oCmd As New SqlCommand(SQLCMD, scConnection, stTransaction)
            oCmd.CommandTimeout = SQLTIMEOUT
            oCmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Fails if #Source does not exist in this session. The sync and async bulk paths call it from
    ''' their Finally blocks.
    ''' </summary>
    Protected Shared Sub DropSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
        Const SQLCMD As String = "DROP TABLE [#Source]"
        Using oCmd As New SqlCommand(SQLCMD, scConnection, stTransaction)
            oCmd.CommandTimeout = SQLTIMEOUT
            oCmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Column names must match #Source for the name-based bulk copy mappings. Column order must
    ''' match the indexes SetRowMerge writes.
    ''' </summary>
    Protected Shared Function CreateBulkMergeTable() As DataTable
        CreateBulkMergeTable = New DataTable("Calendar")
        CreateBulkMergeTable.Columns.Add("CalendarID", GetType(Int32))
        CreateBulkMergeTable.Columns.Add("CalendarDate", GetType(Date))
        CreateBulkMergeTable.Columns.Add("Name", GetType(String))
        CreateBulkMergeTable.Columns.Add("IsPublicHoliday", GetType(Boolean))
        CreateBulkMergeTable.Columns.Add("CalendarType", GetType(String))
        CreateBulkMergeTable.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
    End Function

    Protected Shared Function CreateBulkDeleteTable() As DataTable
        CreateBulkDeleteTable = New DataTable("Calendar")
        CreateBulkDeleteTable.Columns.Add("CalendarID", GetType(Int32))
    End Function

    ''' <summary>
    ''' Returns the raw first column of the first row; callers cast it.
    ''' </summary>
    Protected Shared Function LoadFromScalar(scCommand As SqlCommand) As Object
        Return scCommand.ExecuteScalar()
    End Function

    ''' <summary>
    ''' Only the first row is read. Extra rows are ignored, and no rows at all gives Nothing.
    ''' </summary>
    Protected Shared Function LoadFromCommand(scCommand As SqlCommand) As DbPcsCalendar
        LoadFromCommand = Nothing
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                If drReader.Read Then LoadFromCommand = New DbPcsCalendar(drReader)
            Finally
                ' Closing in Finally ends the reader even when the constructor throws on a value;
                ' the Using then disposes it.
                drReader.Close()
            End Try
        End Using
    End Function

    Protected Shared Function LoadFromCommandList(scCommand As SqlCommand) As List(Of DbPcsCalendar)
        LoadFromCommandList = New List(Of DbPcsCalendar)
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                While drReader.Read
                    LoadFromCommandList.Add(New DbPcsCalendar(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Creates a typed parameter and sets its value in one step, for use with ad hoc WHERE
    ''' fragments.
    ''' </summary>
    Protected Shared Function CreateParam(strName As String, sdtType As SqlDbType, objValue As Object) As SqlParameter
        Return New SqlParameter(strName, sdtType) With {.Value = objValue}
    End Function

    ''' <summary>
    ''' astrWhere entries are raw SQL fragments placed in the text as they are, and aspParams supply
    ''' the values those fragments reference.
    ''' </summary>
    Protected Shared Function CreateCount(astrWhere As String(), aspParams As SqlParameter(), scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "SELECT COUNT(*)" & vbNewLine & _
                                "FROM [Calendar]"
        If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then
            ' Each fragment is wrapped in parentheses and joined with AND. For example,
            ' {"[IsPublicHoliday] = 1", "[Name] = @Name"} becomes WHERE ([IsPublicHoliday] = 1),
            ' then a new line with AND ([Name] = @Name).
            strSQL &= vbNewLine & "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")"
        End If
        CreateCount = New SqlCommand(strSQL, scConnection, stTransaction)
        CreateCount.CommandTimeout = SQLTIMEOUT
        If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then CreateCount.Parameters.AddRange(aspParams)
    End Function

    ''' <summary>
    ''' Passes a limit of -1, which means no TOP clause.
    ''' </summary>
    Protected Shared Function CreateSelect(astrWhere As String(), aspParams As SqlParameter(), astrSort As String(), scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)
    End Function

    Protected Shared Function CreateSelect(astrWhere As String(), aspParams As SqlParameter(), astrSort As String(), intLimit As Integer, scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String
        ' Any negative limit omits TOP. A limit of 0 gives TOP (0), which returns no rows, and 5
        ' gives SELECT TOP (5).
        If intLimit < 0 Then
            strSQL = "SELECT "
        Else
            strSQL = "SELECT TOP (" & intLimit & ") "
        End If
        ' This column order is what the positional reader constructor expects, and it matches
        ' EscapedSelectFields; keep all three in step.
        strSQL &= "[CalendarID], [CalendarDate], [Name], [IsPublicHoliday], [CalendarType]" & vbNewLine & _
                    "FROM [Calendar]"
        If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then
            strSQL &= vbNewLine & "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")"
        End If
        If astrSort IsNot Nothing AndAlso astrSort.Length > 0 Then
            ' Sort entries are placed in the text as they are. For example, {"[CalendarDate]
            ' DESC", "[Name]"} gives ORDER BY [CalendarDate] DESC, [Name].
            strSQL &= vbNewLine & "ORDER BY " & String.Join(", ", astrSort)
        End If
        CreateSelect = New SqlCommand(strSQL, scConnection, stTransaction)
        CreateSelect.CommandTimeout = SQLTIMEOUT
        ' Parameters are attached only when given. Any @name in a WHERE fragment without a
        ' matching parameter fails when the command executes.
        If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then CreateSelect.Parameters.AddRange(aspParams)
    End Function

    Protected Shared Function CreateInsert(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        ' OUTPUT goes into a table variable that is then selected, so the new CalendarID comes
        ' back as an ordinary result set that Save reads as its first column.
        Dim strSQL As String = "DECLARE @Output TABLE([CalendarID] INT);" & vbNewLine & _
                                "INSERT INTO [Calendar] ([CalendarDate], [Name], [IsPublicHoliday], [CalendarType])" & vbNewLine & _
                                "OUTPUT INSERTED.[CalendarID] INTO @Output" & vbNewLine & _
                                "VALUES (@CalendarDate, @Name, @IsPublicHoliday, @CalendarType);" & vbNewLine & _
                                "SELECT * FROM @Output"
        CreateInsert = New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        ' Parameters are added in the order SetParamsInsert fills them by index; their values are
        ' set later.
        CreateInsert.Parameters.Add("@CalendarDate", SqlDbType.Date)
        CreateInsert.Parameters.Add("@Name", SqlDbType.NVarChar)
        CreateInsert.Parameters.Add("@IsPublicHoliday", SqlDbType.Bit)
        CreateInsert.Parameters.Add("@CalendarType", SqlDbType.VarChar)
    End Function

    Protected Shared Function CreateUpdate(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Const SQLCMD As String = "UPDATE [Calendar]" & vbNewLine & _
                                    "SET [CalendarDate] = @CalendarDate, [Name] = @Name, [IsPublicHoliday] = @IsPublicHoliday, [CalendarType] = @CalendarType" & vbNewLine & _
                                    "WHERE ([CalendarID] = @CalendarID)"
        CreateUpdate = New SqlCommand(SQLCMD, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        ' This index order must match SetParamsUpdate, with @CalendarID first.
        CreateUpdate.Parameters.Add("@CalendarID", SqlDbType.Int)
        CreateUpdate.Parameters.Add("@CalendarDate", SqlDbType.Date)
        CreateUpdate.Parameters.Add("@Name", SqlDbType.NVarChar)
        CreateUpdate.Parameters.Add("@IsPublicHoliday", SqlDbType.Bit)
        CreateUpdate.Parameters.Add("@CalendarType", SqlDbType.VarChar)
    End Function

    Protected Shared Function CreateDelete(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Const SQLCMD As String = "DELETE FROM [Calendar]" & vbNewLine & _
                                    "WHERE [CalendarID] = @CalendarID"
        CreateDelete = New SqlCommand(SQLCMD, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        CreateDelete.Parameters.Add("@CalendarID", SqlDbType.Int)
    End Function

    Protected Shared Function CreateBulkMerge(blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, astrPartitionFields As String(), scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        ' Declares @Output for the ID, the action and the source index, then joins Calendar to
        ' #Source on CalendarID. The IS NULL branch makes two NULL IDs match, which a plain =
        ' would not.
        Dim strSQL As String = "DECLARE @Output TABLE([CalendarID] INT, [__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbNewLine & _
                                "MERGE INTO [Calendar] AS d" & vbNewLine & _
                                "USING [#Source] AS s" & vbNewLine & _
                                "ON (((d.[CalendarID] IS NOT NULL AND s.[CalendarID] IS NOT NULL AND d.[CalendarID] = s.[CalendarID]) OR (d.[CalendarID] IS NULL AND s.[CalendarID] IS NULL)))" & vbNewLine
        ' Partition fields add equality tests to the join. Below, they also limit deletes to
        ' target rows whose field equals a parameter named @ plus the field name; this command
        ' adds no such parameters, so the caller must. Example: {"CalendarType"} adds AND
        ' (d.[CalendarType] = s.[CalendarType]).
        If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
            strSQL &= "AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField As String) "d." & EscapeSqlName(strField) & " = s." & EscapeSqlName(strField)).ToArray) & ")" & vbNewLine
        End If
        If blnInsert Then
            ' Source rows with no matching target are inserted without the ID column. The database
            ' assigns a new ID, which comes back through OUTPUT.
            strSQL &= "WHEN NOT MATCHED BY TARGET" & vbNewLine & _
                        "    THEN INSERT ([CalendarDate], [Name], [IsPublicHoliday], [CalendarType])" & vbNewLine & _
                        "    VALUES (s.[CalendarDate], s.[Name], s.[IsPublicHoliday], s.[CalendarType])" & vbNewLine
        End If
        ' Without partitions, every target row missing from #Source is deleted, so a
        ' delete-enabled merge must be given the full set of rows.
        If blnDelete Then
            If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
                strSQL &= "WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField As String) "d." & EscapeSqlName(strField) & " = @" & strField).ToArray) & ")" & vbNewLine
            Else
                strSQL &= "WHEN NOT MATCHED BY SOURCE" & vbNewLine
            End If
            strSQL &= "    THEN DELETE" & vbNewLine
        End If
        If blnUpdate Then
            ' Matched rows are updated only when the uploaded __MODIFIED__ flag is 1. Matched rows
            ' with the flag at 0 produce no action and no output row.
            strSQL &= "WHEN MATCHED AND " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & vbNewLine
            strSQL &= "    THEN UPDATE SET d.[CalendarDate] = s.[CalendarDate], d.[Name] = s.[Name], d.[IsPublicHoliday] = s.[IsPublicHoliday], d.[CalendarType] = s.[CalendarType]" & vbNewLine
        End If
        ' For deletes, INSERTED.[CalendarID] and s.[__RecordIndex__] are both NULL, since no
        ' source row exists; ProcessMerge relies on this.
        strSQL &= "OUTPUT INSERTED.[CalendarID], $action, s.[__RecordIndex__] INTO @Output;" & vbNewLine
        strSQL &= "SELECT * FROM @Output"
        ' The batch carries no parameters; all values come from #Source.
        CreateBulkMerge = New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
    End Function

    Protected Shared Function CreateBulkDelete(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        ' Deletes through a join on #Source, matching CalendarID the same way as the MERGE. Each
        ' staged ID removes its matching row, and IDs with no row are ignored.
        Const SQLCMD As String = "DELETE d" & vbNewLine & _
                                    "FROM [Calendar] d" & vbNewLine & _
                                    "INNER JOIN [#Source] s ON (((d.[CalendarID] IS NOT NULL AND s.[CalendarID] IS NOT NULL AND d.[CalendarID] = s.[CalendarID]) OR (d.[CalendarID] IS NULL AND s.[CalendarID] IS NULL)))"
        CreateBulkDelete = New SqlCommand(SQLCMD, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
    End Function

    Protected Shared Function EscapeSqlName(strName As String) As String
        ' Wraps the name in brackets and doubles any closing bracket, so a]b becomes [a]]b].
        Return "[" & strName.Replace("]", "]]") & "]"
    End Function

    ''' <summary>
    ''' The filter is literal SQL with no parameters. Returns an empty list when no row is a public
    ''' holiday.
    ''' </summary>
    Public Shared Function LoadAllPublicHolidays(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsCalendar)
        Using scCommand As SqlCommand = CreateSelect({"[IsPublicHoliday] = 1"}, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function


    ''
    ''/// <summary>
    ''///   A structure counting the records inserted, updated and deleted by a merge.
    ''</summary>
    ''
    Public Structure Changes
        ''' <summary>
        ''' Total is computed once in the constructor, e.g. counts (2, 1, 0) give Total 3. Changing
        ''' a count field afterwards does not update Total.
        ''' </summary>
        Dim Total As Integer
        Dim Inserted As Integer
        Dim Updated As Integer
        Dim Deleted As Integer
        Public Sub New(intInserted As Integer, intUpdated As Integer, intDeleted As Integer)
            Me.Total = intInserted + intUpdated + intDeleted
            Me.Inserted = intInserted
            Me.Updated = intUpdated
            Me.Deleted = intDeleted
        End Sub
    End Structure

    
    ''
    ''/// <summary>
    ''///   Holds the column index of each field in a data reader.
    ''</summary>
    ''
    Public NotInheritable Class Ordinals
        ''' <summary>
        ''' Each field holds a reader column index, or -1 from List.IndexOf when the column is
        ''' missing. The record constructor that takes Ordinals skips fields that are -1.
        ''' </summary>
        Public FieldCalendarID As Integer
        Public FieldCalendarDate As Integer
        Public FieldName As Integer
        Public FieldIsPublicHoliday As Integer
        Public FieldCalendarType As Integer

        ''' <summary>
        ''' Build this once per reader and reuse it for every row. Lookup ignores case because both
        ''' sides are lowered, and strFieldPrefix is prepended first: prefix cal_ looks for
        ''' cal_calendarid. If two columns share a name, the first one wins.
        ''' </summary>
        Public Sub New(drReader As SqlDataReader, Optional strFieldPrefix As String = Nothing)
            Dim astrColumns As String() = New String(drReader.FieldCount - 1) {}
            For intOrdinal As Integer = 0 To astrColumns.Length - 1
                astrColumns(intOrdinal) = drReader.GetName(intOrdinal).ToLower
            Next
            Dim lstColumns As New List(Of String)(astrColumns)
            ' These fields are required for all upserts
            FieldCalendarID = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "CalendarID").ToLower)
            FieldCalendarDate = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "CalendarDate").ToLower)
            FieldName = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "Name").ToLower)
            FieldIsPublicHoliday = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "IsPublicHoliday").ToLower)
            ' These fields may be considered optional, and may not be included in the select
            FieldCalendarType = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "CalendarType").ToLower)
        End Sub
    End Class

    
    ''
    ''/// <summary>
    ''///   Returns the number of records in the database.
    ''</summary>
    ''
    Public Shared Async Function GetCountAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Threading.Tasks.Task(Of Integer)
        ' Mirrors GetCount with an awaited scalar call. The Using ends after the await, so the
        ' command stays alive until the result arrives.
        Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return CInt(Await LoadFromScalarAsync(scCommand))
        End Using
    End Function

    
    ''
    ''/// <summary>
    ''///   Loads all records from the database.
    ''</summary>
    ''
    Public Shared Async Function LoadAllAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Threading.Tasks.Task(Of List(Of DbPcsCalendar))
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            ' Awaiting inside the Using keeps the command undisposed until all rows are read.
            Return Await LoadFromCommandListAsync(scCommand)
        End Using
    End Function

    
    ''
    ''/// <summary>
    ''///   Loads a record from the database.
    ''</summary>
    ''
    Public Shared Async Function LoadByIDAsync(intCalendarID As Int32, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Threading.Tasks.Task(Of DbPcsCalendar)
        Using scCommand As SqlCommand = CreateSelect({"[CalendarID] = @CalendarID"}, {CreateParam("@CalendarID", SqlDbType.Int, intCalendarID)}, Nothing, scConnection, stTransaction)
            ' Completes with Nothing when no row matches, as LoadByID does.
            Return Await LoadFromCommandAsync(scCommand)
        End Using
    End Function

    
    ''
    ''/// <summary>
    ''///   Saves the record upstream.
    ''</summary>
    ''
    Public Async Function SaveAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Threading.Tasks.Task
        ' Uses the same flag logic as Save, with each database call awaited.
        If m_blnIsNew Then
            ' Inserts must be done in a synchronous way in order to determine keys
            Using scCommand As SqlCommand = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scCommand)
                Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync
                    Try
                        If Await drReader.ReadAsync Then
                            ' The ID is read before the flags are cleared, so callers awaiting the
                            ' task see the new ID.
                            CalendarID = CInt(drReader(0))
                        End If
                    Finally
                        drReader.Close()
                    End Try
                End Using
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        ElseIf m_blnIsDirty Then
            Using scCommand As SqlCommand = CreateUpdate(scConnection, stTransaction)
                SetParamsUpdate(scCommand)
                Await scCommand.ExecuteNonQueryAsync()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        End If

    End Function

    
    ''
    ''/// <summary>
    ''///   Deletes the record from the database.
    ''</summary>
    ''
    Public Async Function DeleteAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Threading.Tasks.Task
        ' A record that was never saved sends nothing, as in Delete.
        If Not m_blnIsNew Then
            Using scCommand As SqlCommand = CreateDelete(scConnection, stTransaction)
                SetParamsDelete(scCommand)
                Await scCommand.ExecuteNonQueryAsync()
            End Using
        End If
    End Function

    
    ''
    ''/// <summary>
    ''///   Saves the collection of records upstream.
    ''</summary>
    ''
    Public Shared Async Function SaveAsync(lstRecords As List(Of DbPcsCalendar), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Threading.Tasks.Task(Of Changes)
        ' This wrapper is safe to use when merging new records.
        Dim lstSave As New LinkedList(Of DbPcsCalendar)
        For Each oRecord As DbPcsCalendar In lstRecords
            ' Filters to new or dirty records as the synchronous Save does. Output indexes refer
            ' to positions in this filtered array.
            If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then lstSave.AddLast(oRecord)
        Next
        Return Await BulkMergeAsync(lstSave.ToArray, True, True, False, scConnection, stTransaction)
    End Function

    
    ''
    ''/// <summary>
    ''///   Attempts to equalize database records with the collection of records preseneted.
    ''</summary>
    ''
    Public Shared Async Function SyncAsync(lstRecords As List(Of DbPcsCalendar), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Threading.Tasks.Task(Of Changes)
        ' This wrapper is safe to use if given all records to sync in the table, and only those records.
        Return Await BulkMergeAsync(lstRecords.ToArray, True, True, True, scConnection, stTransaction)
    End Function

    
    ''
    ''/// <summary>
    ''///   Deletes the collection of records from the database.
    ''</summary>
    ''
    Public Shared Async Function DeleteAsync(lstRecords As List(Of DbPcsCalendar), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Threading.Tasks.Task(Of Integer)
        ' Completes with the affected row count from the DELETE join.
        Return Await BulkDeleteAsync(lstRecords.ToArray, scConnection, stTransaction)
    End Function

    
    ''
    ''/// <summary>
    ''///   The primary bulk merge function that handles merging the array of records with the database.
    ''</summary>
    ''
    Protected Shared Async Function BulkMergeAsync(atRecords As DbPcsCalendar(), blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As Threading.Tasks.Task(Of Changes)
        ' oChanges is assigned only when ProcessMergeAsync succeeds; on failure the exception is
        ' rethrown before oChanges would be returned.
        Dim oException As Exception = Nothing
        Dim oChanges As Changes
        Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)
        Try
            Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)
            Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                oChanges = Await ProcessMergeAsync(atRecords, scMerge, scConnection, stTransaction)
            End Using
        Catch oEx As Exception
            oException = oEx
        Finally
            ' Await is not allowed inside Finally in Visual Basic, so the synchronous drop runs
            ' here. The rule is the same as in BulkMerge: always drop without a transaction, but
            ' only on success with one.
            If oException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try
        If oException IsNot Nothing Then Throw oException
        ' Records are marked saved only after both the merge and the cleanup succeeded.
        For Each oRecord As DbPcsCalendar In atRecords
            oRecord.m_blnIsNew = False
            oRecord.m_blnIsDirty = False
        Next
        Return oChanges
    End Function

    
    ''
    ''/// <summary>
    ''///   The primary bulk delete function that handles deleting the array of records from the database.
    ''</summary>
    ''
    Protected Shared Async Function BulkDeleteAsync(atRecords As DbPcsCalendar(), scConnection As SqlConnection, stTransaction As SqlTransaction) As Threading.Tasks.Task(Of Integer)
        ' Follows the same staging and cleanup order as BulkDelete, with the upload and the DELETE
        ' awaited.
        Dim oException As Exception = Nothing
        Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)
        Try
            Using dtUpload As DataTable = CreateBulkDeleteTable
                For Each oRecord As DbPcsCalendar In atRecords
                    Dim drRow As DataRow = dtUpload.NewRow
                    oRecord.SetRowDelete(drRow)
                    dtUpload.Rows.Add(drRow)
                Next
                Using scBulkCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    scBulkCopy.DestinationTableName = "#Source"
                    For Each oColumn As DataColumn In dtUpload.Columns
                        scBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(oColumn.ColumnName, oColumn.ColumnName))
                    Next
                    Await scBulkCopy.WriteToServerAsync(dtUpload)
                End Using
            End Using
            Using scDelete As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                ' The Finally block drops #Source after the awaited DELETE finishes and before the
                ' count is returned.
                Return Await scDelete.ExecuteNonQueryAsync()
            End Using
        Catch oEx As Exception
            oException = oEx
        Finally
            If oException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try
        If oException IsNot Nothing Then Throw oException
    End Function

    
    ''
    ''/// <summary>
    ''///   When bulk merging a record, processes the before/after records and merges to the database.
    ''</summary>
    ''
    Protected Shared Async Function ProcessMergeAsync(atRecords As DbPcsCalendar(), scMerge As SqlCommand, scConnection As SqlConnection, stTransaction As SqlTransaction) As Threading.Tasks.Task(Of Changes)
        Dim intInserted As Integer, intUpdated As Integer, intDeleted As Integer
        ' Handles output like ProcessMerge: column 2 indexes atRecords, column 0 is the new or
        ' existing ID, and column 1 is the action.
        Using drMerge As SqlDataReader = Await scMerge.ExecuteReaderAsync
            Try
                While Await drMerge.ReadAsync
                    If Not drMerge.IsDBNull(2) Then
                        atRecords(CInt(drMerge(2))).CalendarID = CInt(drMerge(0))
                    End If
                    Select Case CStr(drMerge(1)).ToLowerInvariant
                        Case "insert" : intInserted += 1
                        Case "update" : intUpdated += 1
                        Case "delete" : intDeleted += 1
                    End Select
                End While
            Finally
                drMerge.Close()
            End Try
        End Using
        Return New Changes(intInserted, intUpdated, intDeleted)
    End Function

    
    ''
    ''/// <summary>
    ''///   Uploads the records to the temporary merge table on the database.
    ''</summary>
    ''
    Protected Shared Async Function UploadMergeRecordsToTempAsync(atRecords As DbPcsCalendar(), scConnection As SqlConnection, stTransaction As SqlTransaction) As Threading.Tasks.Task
        ' Rows are built in array order, so the server-assigned __RecordIndex__ values 0, 1, 2
        ' match array positions.
        Dim drRow As DataRow
        Using dtUpload As DataTable = CreateBulkMergeTable
            For Each oRecord As DbPcsCalendar In atRecords
                drRow = dtUpload.NewRow
                oRecord.SetRowMerge(drRow)
                dtUpload.Rows.Add(drRow)
            Next
            Using scBulkCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                scBulkCopy.DestinationTableName = "#Source"
                For Each oColumn As DataColumn In dtUpload.Columns
                    scBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(oColumn.ColumnName, oColumn.ColumnName))
                Next
                Await scBulkCopy.WriteToServerAsync(dtUpload)
            End Using
        End Using
    End Function

    
    ''
    ''/// <summary>
    ''///   Creates a temporary table to merge records to on the database.
    ''</summary>
    ''
    Protected Shared Async Function CreateMergeSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Threading.Tasks.Task
        ' Must define the same columns as CreateMergeSourceTempTable, because SetRowMerge, the
        ' bulk copy mappings and the MERGE text all rely on them.
        Const SQLCMD As String = "CREATE TABLE [#Source] (" & _
                                    "[CalendarID] INT, " & _
                                    "[CalendarDate] DATE, " & _
                                    "[Name] NVARCHAR(MAX), " & _
                                    "[IsPublicHoliday] BIT, " & _
                                    "[CalendarType] VARCHAR(MAX), " & _
                                    "[__RecordIndex__] BIGINT IDENTITY(0, 1), " & _
                                    "[__MODIFIED__] BIT NOT NULL" & _
                                ")"
        Using oCmd As New SqlCommand(SQLCMD, scConnection, stTransaction)
            oCmd.CommandTimeout = SQLTIMEOUT
            Await oCmd.ExecuteNonQueryAsync()
        End Using
    End Function

    
    ''
    ''/// <summary>
    ''///   Creates a temporary table to delete records to on the database.
    ''</summary>
    ''
    Protected Shared Async Function CreateDeleteSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Threading.Tasks.Task
        Const SQLCMD As String = "CREATE TABLE [#Source] (" & _
                                    "[CalendarID] INT" & _
                                ")"
        Using oCmd As New SqlCommand(SQLCMD, scConnection, stTransaction)
            oCmd.CommandTimeout = SQLTIMEOUT
            Await oCmd.ExecuteNonQueryAsync()
        End Using
    End Function

    
    ''
    ''/// <summary>
    ''///   Drops the temporary table on the database.
    ''</summary>
    ''
    Protected Shared Async Function DropSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Threading.Tasks.Task
        Const SQLCMD As String = "DROP TABLE [#Source]"
        Using oCmd As New SqlCommand(SQLCMD, scConnection, stTransaction)
            oCmd.CommandTimeout = SQLTIMEOUT
            Await oCmd.ExecuteNonQueryAsync()
        End Using
    End Function

    
    ''
    ''/// <summary>
    ''///   Returns the first column of the first row of the command's result.
    ''</summary>
    ''
    Protected Shared Async Function LoadFromScalarAsync(scCommand As SqlCommand) As Threading.Tasks.Task(Of Object)
        ' Returns the raw scalar; callers such as GetCountAsync cast it.
        Return Await scCommand.ExecuteScalarAsync()
    End Function

    
    ''
    ''/// <summary>
    ''///   Loads a record from the database.
    ''</summary>
    ''
    Protected Shared Async Function LoadFromCommandAsync(scCommand As SqlCommand) As Threading.Tasks.Task(Of DbPcsCalendar)
        ' Stays Nothing unless a row is read, which callers treat as not found.
        Dim oRecord As DbPcsCalendar = Nothing
        Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync()
            Try
                ' Uses the same positional constructor as LoadFromCommand, so the command must
                ' come from CreateSelect.
                If Await drReader.ReadAsync() Then oRecord = New DbPcsCalendar(drReader)
            Finally
                drReader.Close()
            End Try
        End Using
        Return oRecord
    End Function

    
    ''
    ''/// <summary>
    ''///   Loads a list of records from the database command.
    ''</summary>
    ''
    Protected Shared Async Function LoadFromCommandListAsync(scCommand As SqlCommand) As Threading.Tasks.Task(Of List(Of DbPcsCalendar))
        ' Starts empty, so a query that returns no rows yields an empty list.
        Dim lstRecords As New List(Of DbPcsCalendar)
        Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync()
            Try
                While Await drReader.ReadAsync()
                    lstRecords.Add(New DbPcsCalendar(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using
        Return lstRecords
    End Function
End Class
