' Maps rows of the PosPriceBreakQuantity table to objects and moves them to and from SQL Server.
' Single rows go through parameterised INSERT, UPDATE and DELETE commands; batches go through a
' #Source temp table. Each object tracks two flags, new and dirty: property setters raise change
' events and mark the object dirty, and the single-row Save picks insert or update from those
' flags. The bulk paths create #Source, fill it with SqlBulkCopy, run one MERGE or joined DELETE
' against it and then drop it, so these steps must run in that order on one connection. Each
' public operation has an Async twin that follows the same steps with awaited calls.
#Region "Imports"
Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Threading.Tasks
#End Region

#Region "GalneVan.DbPcsPosPriceBreakQuantity"

Partial Public Class DbPcsPosPriceBreakQuantity
    Implements System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' CommandTimeout is measured in seconds, so 30 allows each command 30 seconds
    ''' before it times out.
    ''' </summary>
    Public Const SQLTIMEOUT As Integer = 30
    ''' <summary>
    ''' Name of the extra bit column carried in #Source. The MERGE updates a matched row only when
    ''' this column is 1, and every use passes the name through EscapeSqlName, giving
    ''' [__MODIFIED__].
    ''' </summary>
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

#Region "Fields"
    ''' <summary>
    ''' Primary key. A new object gets a fresh Guid at construction, and changing the key later does
    ''' not set the dirty flag.
    ''' </summary>
    Private m_gPriceBreakQuantityID As System.Guid
    Private m_gPriceBreakID As System.Guid
    Private m_decBreakQuantity As Decimal
    Private m_decPriceEachIncGst As Decimal
    Private m_blnActive As Boolean

    ''' <summary>
    ''' Only the public parameterless constructor sets this to True, and a successful Save or bulk
    ''' merge clears it. Objects built from a reader start False, so they are treated as rows that
    ''' already exist.
    ''' </summary>
    Private m_blnIsNew As Boolean
    ''' <summary>
    ''' Every setter except the key's sets this when its value actually changes. Save, SaveAsync and
    ''' the bulk merges clear it, and SetRowMerge copies it into the modified column so that the
    ''' MERGE skips updating unchanged rows.
    ''' </summary>
    Private m_blnIsDirty As Boolean

    ''' <summary>
    ''' Lists the five columns in the same order as CreateSelect's column list and as the index
    ''' reads in the positional constructor.
    ''' </summary>
    Public Shared ReadOnly EscapedSelectFields() As String = New String() {
        "[PriceBreakQuantityID]",
        "[PriceBreakID]",
        "[BreakQuantity]",
        "[PriceEachIncGst]",
        "[Active]"
        }
#End Region

#Region "Properties"
    Public Property PriceBreakQuantityID() As System.Guid
        Get
            Return m_gPriceBreakQuantityID
        End Get
        Set(ByVal value As System.Guid)
            ' Object.Equals compares the boxed values, so assigning the current value raises no
            ' event. Unlike the other setters, this one leaves m_blnIsDirty untouched.
            If (Not System.Object.Equals(m_gPriceBreakQuantityID, value)) Then
                m_gPriceBreakQuantityID = value
                Me.RaisePropertyChanged("PriceBreakQuantityID")
            End If
        End Set
    End Property

    Public Property PriceBreakID() As System.Guid
        Get
            Return m_gPriceBreakID
        End Get
        Set(ByVal value As System.Guid)
            ' A real change marks the record dirty before notifying, so a handler that reacts to
            ' the event already sees the record as needing an update.
            If (Not System.Object.Equals(m_gPriceBreakID, value)) Then
                m_gPriceBreakID = value
                m_blnIsDirty = True
                Me.RaisePropertyChanged("PriceBreakID")
            End If
        End Set
    End Property

    Public Property BreakQuantity() As Decimal
        Get
            Return m_decBreakQuantity
        End Get
        Set(ByVal value As Decimal)
            ' Decimal equality ignores trailing zeros, so setting 5.0 over 5 counts as no change:
            ' the record is not marked dirty and no event is raised.
            If (Not System.Object.Equals(m_decBreakQuantity, value)) Then
                m_decBreakQuantity = value
                m_blnIsDirty = True
                Me.RaisePropertyChanged("BreakQuantity")
            End If
        End Set
    End Property

    Public Property PriceEachIncGst() As Decimal
        Get
            Return m_decPriceEachIncGst
        End Get
        Set(ByVal value As Decimal)
            If (Not System.Object.Equals(m_decPriceEachIncGst, value)) Then
                m_decPriceEachIncGst = value
                m_blnIsDirty = True
                Me.RaisePropertyChanged("PriceEachIncGst")
            End If
        End Set
    End Property

    Public Property Active() As Boolean
        Get
            Return m_blnActive
        End Get
        Set(ByVal value As Boolean)
            ' Setting True over True is no change, so only a real flip of Active makes the next
            ' Save issue an UPDATE.
            If (Not System.Object.Equals(m_blnActive, value)) Then
                m_blnActive = value
                m_blnIsDirty = True
                Me.RaisePropertyChanged("Active")
            End If
        End Set
    End Property

#End Region

#Region "Events"
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler _
            Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
#End Region

#Region "Existing Methods"
#Region "Constructors"
    ''' <summary>
    ''' Builds an unsaved record with a new key. The other fields keep their defaults (empty
    ''' PriceBreakID, zero amounts, Active False) until set, and m_blnIsNew makes the next Save
    ''' insert the record.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        m_gPriceBreakQuantityID = System.Guid.NewGuid()

        m_blnIsNew = True
    End Sub

    ''' <summary>
    ''' Reads by position, so the reader's first five columns must be in the order CreateSelect
    ''' emits them, and a NULL in any of them makes its cast throw. Fields are assigned directly, so
    ''' no change events fire and the record is neither new nor dirty.
    ''' </summary>
    Protected Sub New(ByVal drReader As SqlDataReader)
        m_gPriceBreakQuantityID = CType(drReader(0), System.Guid)
        m_gPriceBreakID = CType(drReader(1), System.Guid)
        m_decBreakQuantity = CType(drReader(2), Decimal)
        m_decPriceEachIncGst = CType(drReader(3), Decimal)
        m_blnActive = CType(drReader(4), Boolean)
    End Sub

    ''' <summary>
    ''' Reads at the indexes held by an Ordinals object. A column it did not find (index -1) is
    ''' skipped and its field keeps its default; for example, a reader without Active yields Active
    ''' False.
    ''' </summary>
    Public Sub New(ByVal drReader As SqlDataReader, ByVal oOrdinals As Ordinals)
        If (oOrdinals.FieldPriceBreakQuantityID > -1) Then
            m_gPriceBreakQuantityID = CType(drReader(oOrdinals.FieldPriceBreakQuantityID), System.Guid)
        End If
        If (oOrdinals.FieldPriceBreakID > -1) Then
            m_gPriceBreakID = CType(drReader(oOrdinals.FieldPriceBreakID), System.Guid)
        End If
        If (oOrdinals.FieldBreakQuantity > -1) Then
            m_decBreakQuantity = CType(drReader(oOrdinals.FieldBreakQuantity), Decimal)
        End If
        If (oOrdinals.FieldPriceEachIncGst > -1) Then
            m_decPriceEachIncGst = CType(drReader(oOrdinals.FieldPriceEachIncGst), Decimal)
        End If
        If (oOrdinals.FieldActive > -1) Then
            m_blnActive = CType(drReader(oOrdinals.FieldActive), Boolean)
        End If
    End Sub

#End Region

#Region "INotifyPropertyChanged Members"
    ''' <summary>
    ''' RaiseEvent does nothing when no handler is attached, so the setters can call this whether or
    ''' not anything is listening.
    ''' </summary>
    Protected Sub RaisePropertyChanged(ByVal strPropertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(strPropertyName))
    End Sub

#End Region

#Region "Save / Delete"
    ''' <summary>
    ''' Fills the five parameters by index, so the values must follow the order in which
    ''' CreateInsert adds them: key, PriceBreakID, BreakQuantity, PriceEachIncGst, Active.
    ''' </summary>
    Protected Sub SetParamsInsert(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_gPriceBreakQuantityID
        scCommand.Parameters(1).Value = m_gPriceBreakID
        scCommand.Parameters(2).Value = m_decBreakQuantity
        scCommand.Parameters(3).Value = m_decPriceEachIncGst
        scCommand.Parameters(4).Value = m_blnActive
    End Sub

    ''' <summary>
    ''' CreateUpdate adds the same parameters in the same order, key first, so they are filled
    ''' exactly as for the insert; the key feeds only the WHERE clause.
    ''' </summary>
    Protected Sub SetParamsUpdate(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_gPriceBreakQuantityID
        scCommand.Parameters(1).Value = m_gPriceBreakID
        scCommand.Parameters(2).Value = m_decBreakQuantity
        scCommand.Parameters(3).Value = m_decPriceEachIncGst
        scCommand.Parameters(4).Value = m_blnActive
    End Sub

    ''' <summary>
    ''' CreateDelete adds only the key parameter, at index 0.
    ''' </summary>
    Protected Sub SetParamsDelete(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_gPriceBreakQuantityID
    End Sub

    ''' <summary>
    ''' Writes by column index into a row from CreateBulkMergeTable, whose sixth column is the
    ''' modified flag. The dirty flag goes there so the MERGE updates only changed rows.
    ''' </summary>
    Protected Sub SetRowMerge(ByVal drRow As DataRow)
        drRow(0) = m_gPriceBreakQuantityID
        drRow(1) = m_gPriceBreakID
        drRow(2) = m_decBreakQuantity
        drRow(3) = m_decPriceEachIncGst
        drRow(4) = m_blnActive
        drRow(5) = m_blnIsDirty
    End Sub

    ''' <summary>
    ''' The row comes from CreateBulkDeleteTable, which has only the key column.
    ''' </summary>
    Protected Sub SetRowDelete(ByVal drRow As DataRow)
        drRow(0) = m_gPriceBreakQuantityID
    End Sub

#End Region
#End Region

#Region "CustomMethods"
#Region "Life Cycle"
    ''' <summary>
    ''' Counts every row of the table with no filter. ExecuteScalar returns the COUNT(*) value,
    ''' which CInt converts.
    ''' </summary>
    Public Shared Function GetCount(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Integer
        Using scCommand As SqlCommand = CreateCount(astrWhere:=Nothing, aspParams:=Nothing, scConnection:=scConnection, stTransaction:=stTransaction)
            Return CInt(LoadFromScalar(scCommand))
        End Using
    End Function

    ''' <summary>
    ''' Loads every row, active or not, in no guaranteed order because no sort is passed.
    ''' </summary>
    Public Shared Function LoadAll(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As List(Of DbPcsPosPriceBreakQuantity)
        Using scCommand As SqlCommand = CreateSelect(astrWhere:=Nothing, aspParams:=Nothing, astrSort:=Nothing, scConnection:=scConnection, stTransaction:=stTransaction)
            Return DbPcsPosPriceBreakQuantity.LoadFromCommandList(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' The key is passed as a UniqueIdentifier parameter rather than spliced into the SQL. Returns
    ''' Nothing when no row has that key.
    ''' </summary>
    Public Shared Function LoadByID(ByVal gPriceBreakQuantityID As System.Guid, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As DbPcsPosPriceBreakQuantity
        Using scCommand As SqlCommand = CreateSelect(astrWhere:=New String() {"[PriceBreakQuantityID] = @PriceBreakQuantityID"}, aspParams:=New SqlParameter() {CreateParam("@PriceBreakQuantityID", SqlDbType.UniqueIdentifier, gPriceBreakQuantityID)}, astrSort:=Nothing, scConnection:=scConnection, stTransaction:=stTransaction)
            Return DbPcsPosPriceBreakQuantity.LoadFromCommand(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Issues an INSERT for a new record, an UPDATE for a dirty existing one, and nothing
    ''' otherwise. Both flags are cleared only after ExecuteNonQuery returns, so if it throws, the
    ''' record stays new or dirty and a later Save sends the same command again.
    ''' </summary>
    Public Sub Save(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)
        If (m_blnIsNew) Then
            Using scCommand As SqlCommand = CreateInsert(scConnection:=scConnection, stTransaction:=stTransaction)
                SetParamsInsert(scCommand)
                scCommand.ExecuteNonQuery()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        ElseIf (m_blnIsDirty) Then
            ' The update finds its row by the current value of PriceBreakQuantityID.
            Using scCommand As SqlCommand = CreateUpdate(scConnection:=scConnection, stTransaction:=stTransaction)
                SetParamsUpdate(scCommand)
                scCommand.ExecuteNonQuery()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        End If
    End Sub

    ''' <summary>
    ''' A record still flagged new has no row to remove, so the method returns without touching the
    ''' database.
    ''' </summary>
    Public Sub Delete(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)
        If (m_blnIsNew) Then Exit Sub
        Using scCommand As SqlCommand = CreateDelete(scConnection:=scConnection, stTransaction:=stTransaction)
            SetParamsDelete(scCommand)
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Sends only new or dirty records to one MERGE with deletion off, so table rows missing from
    ''' the list are left alone. Example: of 10 records, 2 new and 3 edited, 5 go to #Source and the
    ''' result reads Inserted 2, Updated 3, Total 5 when the 2 new keys are not yet in the table. An
    ''' empty selection still creates and drops #Source and returns zeros.
    ''' </summary>
    Public Shared Function Save(ByVal lstRecords As List(Of DbPcsPosPriceBreakQuantity), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Changes
        Dim lnklstChangedRecords As LinkedList(Of DbPcsPosPriceBreakQuantity) = New LinkedList(Of DbPcsPosPriceBreakQuantity)
        For Each oRecord As DbPcsPosPriceBreakQuantity In lstRecords
            If (oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty) Then
                lnklstChangedRecords.AddLast(oRecord)
            End If
        Next
        Return BulkMerge(atRecords:=lnklstChangedRecords.ToArray(), blnInsert:=True, blnUpdate:=True, blnDelete:=False, scConnection:=scConnection, stTransaction:=stTransaction)
    End Function

    ''' <summary>
    ''' Makes the table match the list: unknown keys are inserted, dirty matches are updated, and
    ''' every table row whose key is not in the list is deleted, since no partition fields narrow
    ''' the delete. An empty list therefore deletes every row. Unchanged records are sent too, so
    ''' they count as matched and are kept.
    ''' </summary>
    Public Shared Function Sync(ByVal lstRecords As List(Of DbPcsPosPriceBreakQuantity), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Changes
        Return BulkMerge(atRecords:=lstRecords.ToArray(), blnInsert:=True, blnUpdate:=True, blnDelete:=True, scConnection:=scConnection, stTransaction:=stTransaction)
    End Function

    ''' <summary>
    ''' Returns the number of rows the joined DELETE removed. Keys absent from the table add
    ''' nothing, so the count can be lower than the length of the list.
    ''' </summary>
    Public Shared Function Delete(ByVal lstRecords As List(Of DbPcsPosPriceBreakQuantity), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Integer
        Return BulkDelete(atRecords:=lstRecords.ToArray(), scConnection:=scConnection, stTransaction:=stTransaction)
    End Function

    ''' <summary>
    ''' Runs create, upload, merge and drop in that order on one connection. #Source is created
    ''' before the Try, so a failure there propagates without any attempt to drop the table.
    ''' </summary>
    Protected Shared Function BulkMerge(ByVal atRecords() As DbPcsPosPriceBreakQuantity, ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Changes
        Dim udtChanges As Changes
        Dim exException As Exception = Nothing
        CreateMergeSourceTempTable(scConnection:=scConnection, stTransaction:=stTransaction)
        Try
            UploadMergeRecordsToTemp(atRecords:=atRecords, scConnection:=scConnection, stTransaction:=stTransaction)
            Using scCommand As SqlCommand = CreateBulkMerge(blnInsert:=blnInsert, blnUpdate:=blnUpdate, blnDelete:=blnDelete, astrPartitionFields:=Nothing, scConnection:=scConnection, stTransaction:=stTransaction)
                udtChanges = ProcessMerge(atRecords:=atRecords, scMerge:=scCommand, scConnection:=scConnection, stTransaction:=stTransaction)
            End Using
        Catch exTemp As Exception
            ' The exception is held here rather than rethrown, so the Finally can decide on the
            ' drop before the exception is thrown again below.
            exException = exTemp
        Finally
            ' The drop runs after success, or after a failure when no transaction was given; a
            ' failure inside a caller's transaction skips it.
            If (exException Is Nothing OrElse stTransaction Is Nothing) Then
                DropSourceTempTable(scConnection:=scConnection, stTransaction:=stTransaction)
            End If
        End Try
        If (exException IsNot Nothing) Then
            Throw exException
        Else
            ' Every record in the batch is marked saved only once the whole merge has succeeded,
            ' including unchanged records sent by Sync. On failure the flags stay as they were.
            For Each oRecord As DbPcsPosPriceBreakQuantity In atRecords
                oRecord.m_blnIsNew = False
                oRecord.m_blnIsDirty = False
            Next
        End If
        Return udtChanges
    End Function

    ''' <summary>
    ''' Same create, upload, run and drop sequence as BulkMerge, using the one-column #Source of
    ''' keys.
    ''' </summary>
    Protected Shared Function BulkDelete(ByVal atRecords() As DbPcsPosPriceBreakQuantity, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Integer
        Dim exException As Exception = Nothing
        CreateDeleteSourceTempTable(scConnection:=scConnection, stTransaction:=stTransaction)
        Try
            Using dtRecords As DataTable = CreateBulkDeleteTable()
                Dim drRow As DataRow
                For Each oRecord As DbPcsPosPriceBreakQuantity In atRecords
                    drRow = dtRecords.NewRow()
                    oRecord.SetRowDelete(drRow)
                    dtRecords.Rows.Add(drRow)
                Next
                ' The bulk copy joins stTransaction when one is given. Columns map by name, so the
                ' DataTable column names must match those of #Source.
                Using scBulkCopy As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    scBulkCopy.DestinationTableName = "#Source"
                    For Each dcColumn As DataColumn In dtRecords.Columns
                        scBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                    Next
                    scBulkCopy.WriteToServer(dtRecords)
                End Using
            End Using
            Using scCommand As SqlCommand = CreateBulkDelete(scConnection:=scConnection, stTransaction:=stTransaction)
                ' Returning from inside the Try still runs the Finally, so #Source is dropped
                ' before the count reaches the caller.
                Return scCommand.ExecuteNonQuery()
            End Using
        Catch exTemp As Exception
            exException = exTemp
        Finally
            If (exException Is Nothing OrElse stTransaction Is Nothing) Then
                DropSourceTempTable(scConnection:=scConnection, stTransaction:=stTransaction)
            End If
        End Try
        If (exException IsNot Nothing) Then
            Throw exException
        End If
    End Function

    ''' <summary>
    ''' Each row of the MERGE output carries $action, which SQL Server writes as INSERT, UPDATE or
    ''' DELETE; lowercasing makes the match independent of case. Example: output rows INSERT,
    ''' INSERT, UPDATE give Changes(2, 1, 0) with Total 3.
    ''' </summary>
    Protected Shared Function ProcessMerge(ByVal atRecords As DbPcsPosPriceBreakQuantity(), ByVal scMerge As SqlCommand, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Changes
        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer
        Using drChanges As SqlDataReader = scMerge.ExecuteReader()
            Try
                While (drChanges.Read())
                    Select Case CStr(drChanges(0)).ToLowerInvariant()
                        Case "insert" : intInserted += 1
                        Case "update" : intUpdated += 1
                        Case "delete" : intDeleted += 1
                    End Select
                End While
            Finally
                drChanges.Close()
            End Try
        End Using
        Return New Changes(intInserted, intUpdated, intDeleted)
    End Function

    ''' <summary>
    ''' Builds an in-memory DataTable with one row per record and bulk copies it into #Source.
    ''' __RecordIndex__ is not in the DataTable, so the server fills it from its identity, numbering
    ''' the inserted rows from 0.
    ''' </summary>
    Protected Shared Sub UploadMergeRecordsToTemp(ByVal atRecords() As DbPcsPosPriceBreakQuantity, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        Dim drRow As DataRow
        Using dtRecords As DataTable = CreateBulkMergeTable()
            For Each oRecord As DbPcsPosPriceBreakQuantity In atRecords
                drRow = dtRecords.NewRow()
                oRecord.SetRowMerge(drRow)
                dtRecords.Rows.Add(drRow)
            Next
            Using scBulkCopy As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                scBulkCopy.DestinationTableName = "#Source"
                For Each dcColumn As DataColumn In dtRecords.Columns
                    scBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                Next
                scBulkCopy.WriteToServer(dtRecords)
            End Using
        End Using
    End Sub

    Protected Shared Sub CreateMergeSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        ' #Source is a local temporary table, seen only by this connection's session. Creating it
        ' again while one already exists on the same connection fails, so bulk calls on one
        ' connection must not overlap. The modified flag is NOT NULL, so every uploaded row must
        ' carry a flag value.
        Dim strSQL As String = "CREATE TABLE [#Source] ([PriceBreakQuantityID] UNIQUEIDENTIFIER, [PriceBreakID] UNIQUEIDENTIFIER, [BreakQuantity] DECIMAL(29,9), [PriceEachIncGst] DECIMAL(29,9), [Active] BIT, [__RecordIndex__] BIGINT IDENTITY(0, 1), " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " BIT NOT NULL)"
        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    Protected Shared Sub CreateDeleteSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        ' Holds only keys, which the joined delete matches against the table.
        Dim strSQL As String = "CREATE TABLE [#Source] ([PriceBreakQuantityID] UNIQUEIDENTIFIER)"
        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Removes the #Source created by either create method; it throws if the connection has no
    ''' #Source.
    ''' </summary>
    Protected Shared Sub DropSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        Const strSQL As String = "DROP TABLE [#Source]"
        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Column names must equal the #Source column names because the bulk copy maps by name. The
    ''' identity column is left out so the server assigns it.
    ''' </summary>
    Protected Shared Function CreateBulkMergeTable() As DataTable
        Dim dtResult As DataTable = New DataTable("PosPriceBreakQuantity")
        ' --- Create Columns
        dtResult.Columns.Add("PriceBreakQuantityID", GetType(System.Guid))
        dtResult.Columns.Add("PriceBreakID", GetType(System.Guid))
        dtResult.Columns.Add("BreakQuantity", GetType(Decimal))
        dtResult.Columns.Add("PriceEachIncGst", GetType(Decimal))
        dtResult.Columns.Add("Active", GetType(Boolean))
        dtResult.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        Return dtResult
    End Function

    ''' <summary>
    ''' A single key column, matching the delete version of #Source.
    ''' </summary>
    Protected Shared Function CreateBulkDeleteTable() As DataTable
        Dim dtResult As DataTable = New DataTable("PosPriceBreakQuantity")
        ' --- Create Columns
        dtResult.Columns.Add("PriceBreakQuantityID", GetType(System.Guid))
        Return dtResult
    End Function

#End Region

#Region "Load From Data Reader"
    ''' <summary>
    ''' Returns ExecuteScalar's raw value, the first column of the first row, for the caller to
    ''' convert.
    ''' </summary>
    Protected Shared Function LoadFromScalar(ByVal scCommand As SqlCommand) As Object
        Return scCommand.ExecuteScalar()
    End Function

    ''' <summary>
    ''' Reads at most one row: any further rows are ignored, and an empty result gives Nothing.
    ''' </summary>
    Protected Shared Function LoadFromCommand(ByVal scCommand As SqlCommand) As DbPcsPosPriceBreakQuantity
        Dim oItem As DbPcsPosPriceBreakQuantity = Nothing
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                If (drReader.Read()) Then
                    oItem = New DbPcsPosPriceBreakQuantity(drReader)
                End If
            Finally
                drReader.Close()
            End Try
        End Using
        Return oItem
    End Function

    ''' <summary>
    ''' An empty result gives an empty list, never Nothing.
    ''' </summary>
    Protected Shared Function LoadFromCommandList(ByVal scCommand As SqlCommand) As List(Of DbPcsPosPriceBreakQuantity)
        Dim lstResults As List(Of DbPcsPosPriceBreakQuantity) = New List(Of DbPcsPosPriceBreakQuantity)
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                While (drReader.Read())
                    lstResults.Add(New DbPcsPosPriceBreakQuantity(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using
        Return lstResults
    End Function

#End Region

#Region "SQL and Parameter Helper Functions"
    ''' <summary>
    ''' Gives the parameter an explicit SqlDbType, so its type is fixed before the value is
    ''' assigned.
    ''' </summary>
    Protected Shared Function CreateParam(ByVal strName As String, ByVal sdtType As SqlDbType, ByVal objValue As Object) As SqlParameter
        Dim spResult As SqlParameter = New SqlParameter(strName, sdtType)
        spResult.Value = objValue
        Return spResult
    End Function

    Protected Shared Function CreateCount(ByVal astrWhere As String(), ByVal aspParams As SqlParameter(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "SELECT COUNT(*)" & vbCrLf &
                "FROM [PosPriceBreakQuantity]"
        ' --- Assemble WHERE statement
        If (astrWhere IsNot Nothing AndAlso astrWhere.Length > 0) Then
            strSQL &= vbCrLf & "WHERE (" & String.Join(")" & vbCrLf & "AND (", astrWhere) & ")"
        End If
        Dim scResult As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
        scResult.CommandTimeout = SQLTIMEOUT
        ' --- Add Parameter Values
        If (aspParams IsNot Nothing AndAlso aspParams.Length > 0) Then
            scResult.Parameters.AddRange(aspParams)
        End If
        Return scResult
    End Function

    Protected Shared Function CreateSelect(ByVal astrWhere As String(), ByVal aspParams As SqlParameter(), ByVal astrSort As String(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        ' Passes -1 as the limit, which selects all rows with no TOP clause.
        Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)
    End Function

    Protected Shared Function CreateSelect(ByVal astrWhere As String(), ByVal aspParams As SqlParameter(), ByVal astrSort As String(), ByVal intLimit As Integer, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String
        ' Any negative limit means no TOP. A limit of 0 yields TOP (0), which returns no rows, and
        ' 10 yields SELECT TOP (10).
        If (intLimit < 0) Then
            strSQL = "SELECT "
        Else
            strSQL = "SELECT TOP (" & intLimit & ") "
        End If
        ' The positional constructor reads this column order by index, so the two must change
        ' together.
        strSQL &= "[PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active]" & vbCrLf &
            "FROM [PosPriceBreakQuantity]"
        ' --- Assemble WHERE statement
        If (astrWhere IsNot Nothing AndAlso astrWhere.Length > 0) Then
            strSQL &= vbCrLf & "WHERE (" & String.Join(")" & vbCrLf & "AND (", astrWhere) & ")"
        End If
        ' --- Assemble ORDER BY statement
        If (astrSort IsNot Nothing AndAlso astrSort.Length > 0) Then
            ' Sort entries are raw SQL joined by commas; for example, {"[BreakQuantity] DESC",
            ' "[PriceBreakID]"} gives ORDER BY [BreakQuantity] DESC, [PriceBreakID].
            strSQL &= vbCrLf & "ORDER BY " & String.Join(", ", astrSort)
        End If
        Dim scResult As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
        scResult.CommandTimeout = SQLTIMEOUT
        ' --- Add parameter values
        If (aspParams IsNot Nothing AndAlso aspParams.Length > 0) Then
            scResult.Parameters.AddRange(aspParams)
        End If
        Return scResult
    End Function

    ''' <summary>
    ''' Parameters are added in the same order that SetParamsInsert fills them by index.
    ''' </summary>
    Protected Shared Function CreateInsert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "INSERT INTO [PosPriceBreakQuantity] ([PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active])" & vbCrLf &
                "VALUES (@PriceBreakQuantityID, @PriceBreakID, @BreakQuantity, @PriceEachIncGst, @Active)"
        Dim scResult As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }
        scResult.Parameters.Add("@PriceBreakQuantityID", SqlDbType.UniqueIdentifier)
        scResult.Parameters.Add("@PriceBreakID", SqlDbType.UniqueIdentifier)
        scResult.Parameters.Add("@BreakQuantity", SqlDbType.Decimal)
        scResult.Parameters.Add("@PriceEachIncGst", SqlDbType.Decimal)
        scResult.Parameters.Add("@Active", SqlDbType.Bit)
        Return scResult
    End Function

    ''' <summary>
    ''' The key appears only in the WHERE clause, so an update never changes a row's key.
    ''' </summary>
    Protected Shared Function CreateUpdate(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "UPDATE [PosPriceBreakQuantity]" & vbCrLf &
                "SET [PriceBreakID] = @PriceBreakID, [BreakQuantity] = @BreakQuantity, [PriceEachIncGst] = @PriceEachIncGst, [Active] = @Active" & vbCrLf &
                "WHERE ([PriceBreakQuantityID] = @PriceBreakQuantityID)"
        Dim scResult As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }
        scResult.Parameters.Add("@PriceBreakQuantityID", SqlDbType.UniqueIdentifier)
        scResult.Parameters.Add("@PriceBreakID", SqlDbType.UniqueIdentifier)
        scResult.Parameters.Add("@BreakQuantity", SqlDbType.Decimal)
        scResult.Parameters.Add("@PriceEachIncGst", SqlDbType.Decimal)
        scResult.Parameters.Add("@Active", SqlDbType.Bit)
        Return scResult
    End Function

    ''' <summary>
    ''' Removes at most the one row whose key matches, or none if it is absent.
    ''' </summary>
    Protected Shared Function CreateDelete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "DELETE FROM [PosPriceBreakQuantity]" & vbCrLf &
                "WHERE [PriceBreakQuantityID] = @PriceBreakQuantityID"
        Dim scResult As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }
        scResult.Parameters.Add("@PriceBreakQuantityID", SqlDbType.UniqueIdentifier)
        Return scResult
    End Function

    Protected Shared Function CreateBulkMerge(ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal astrPartitionFields As String(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        ' Builds one batch: a table variable collects the MERGE's OUTPUT rows, and the final
        ' SELECT returns them for ProcessMerge to count. Rows match when their keys are equal or
        ' both NULL.
        Dim strSQL As String = "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbCrLf &
                "MERGE INTO [PosPriceBreakQuantity] AS d" & vbCrLf &
                "USING [#Source] AS s" & vbCrLf &
                "ON (((d.[PriceBreakQuantityID] IS NOT NULL AND s.[PriceBreakQuantityID] IS NOT NULL AND d.[PriceBreakQuantityID] = s.[PriceBreakQuantityID]) OR (d.[PriceBreakQuantityID] IS NULL AND s.[PriceBreakQuantityID] IS NULL)))" & vbCrLf
        ' Partition fields add equality conditions on those columns to the match. Both callers
        ' here pass Nothing, so matching uses the key alone.
        If (astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0) Then
            strSQL &= "AND (" & String.Join(") AND (", (From strField As String In astrPartitionFields Select "d." & EscapeSqlName(strField) & " = s." & EscapeSqlName(strField)).ToArray()) & ")" & vbCrLf
        End If
        ' An unmatched source row is inserted whatever its modified flag, so a new record is
        ' inserted even though its dirty flag is False.
        If (blnInsert) Then
            strSQL &= "WHEN NOT MATCHED BY TARGET" & vbCrLf
            strSQL &= "    THEN INSERT ([PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active])" & vbCrLf
            strSQL &= "    VALUES (s.[PriceBreakQuantityID], s.[PriceBreakID], s.[BreakQuantity], s.[PriceEachIncGst], s.[Active])" & vbCrLf
        End If
        ' With partition fields, deletion covers only table rows whose fields equal parameters
        ' named @ plus the field name. This method does not add those parameters, so a caller
        ' using partitions must add them. Without partition fields, every unmatched table row is
        ' deleted.
        If (blnDelete) Then
            If (astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0) Then
                strSQL &= "WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", (From strField As String In astrPartitionFields Select "d." & EscapeSqlName(strField) & " = @" & strField).ToArray()) & ")" & vbCrLf
            Else
                strSQL &= "WHEN NOT MATCHED BY SOURCE" & vbCrLf
            End If
            strSQL &= "    THEN DELETE" & vbCrLf
        End If
        ' A matched row is updated only when its modified flag is 1, so clean records sent by Sync
        ' produce no UPDATE output row and are not counted.
        If (blnUpdate) Then
            strSQL &= "WHEN MATCHED AND " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & vbCrLf
            strSQL &= "    THEN UPDATE SET d.[PriceBreakID] = s.[PriceBreakID], d.[BreakQuantity] = s.[BreakQuantity], d.[PriceEachIncGst] = s.[PriceEachIncGst], d.[Active] = s.[Active]" & vbCrLf
        End If
        ' A deleted row has no source row, so its __RecordIndex__ in the output is NULL.
        strSQL &= "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbCrLf
        strSQL &= "SELECT * FROM @Output"
        Dim scResult As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }
        Return scResult
    End Function

    Protected Shared Function CreateBulkDelete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        ' Joins the table to #Source on the key, so all listed rows are removed in one statement.
        Dim strSQL As String = "DELETE d" & vbCrLf &
                "FROM [PosPriceBreakQuantity] d" & vbCrLf &
                "INNER JOIN [#Source] s ON (((d.[PriceBreakQuantityID] IS NOT NULL AND s.[PriceBreakQuantityID] IS NOT NULL AND d.[PriceBreakQuantityID] = s.[PriceBreakQuantityID]) OR (d.[PriceBreakQuantityID] IS NULL AND s.[PriceBreakQuantityID] IS NULL)))"
        Dim scResult As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }
        Return scResult
    End Function

    Protected Shared Function EscapeSqlName(ByVal strName As String) As String
        ' Wraps a name in brackets and doubles any closing bracket inside it, so a]b becomes
        ' [a]]b].
        Return "[" & strName.Replace("]", "]]") & "]"
    End Function

#End Region

    ''' <summary>
    ''' Filters on [Active] = 1 as a literal, so no parameters are needed.
    ''' </summary>
    Public Shared Function LoadAllActive(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As List(Of DbPcsPosPriceBreakQuantity)
        Using scCommand As SqlCommand = CreateSelect(astrWhere:=New String() {"[Active] = 1"}, aspParams:=Nothing, astrSort:=Nothing, scConnection:=scConnection, stTransaction:=stTransaction)
            Return DbPcsPosPriceBreakQuantity.LoadFromCommandList(scCommand)
        End Using
    End Function

#End Region


#Region "Utility Classes"
    ''' <summary>
    ''' Holds the reader's column index for each field, or -1 when that column is absent, so one
    ''' lookup per result set serves every row read through the ordinal constructor.
    ''' </summary>
    Public NotInheritable Class Ordinals
        Public FieldPriceBreakQuantityID As Integer
        Public FieldPriceBreakID As Integer
        Public FieldBreakQuantity As Integer
        Public FieldPriceEachIncGst As Integer
        Public FieldActive As Integer

        ''' <summary>
        ''' Column names are lowercased on both sides, so the match ignores case. A prefix is
        ''' prepended before matching; for example, prefix pbq_ looks for pbq_active. When two
        ''' columns share a name, IndexOf takes the first.
        ''' </summary>
        Public Sub New(ByVal drReader As SqlDataReader, Optional ByVal strFieldPrefix As String = Nothing)
            Dim intIndex As Integer
            Dim lstColumns As New List(Of String)()
            For intIndex = 0 To drReader.FieldCount - 1
                lstColumns.Add(drReader.GetName(intIndex).ToLower())
            Next
            FieldPriceBreakQuantityID = lstColumns.IndexOf(((If((strFieldPrefix Is Nothing), String.Empty, strFieldPrefix)) & "PriceBreakQuantityID").ToLower())
            FieldPriceBreakID = lstColumns.IndexOf(((If((strFieldPrefix Is Nothing), String.Empty, strFieldPrefix)) & "PriceBreakID").ToLower())
            FieldBreakQuantity = lstColumns.IndexOf(((If((strFieldPrefix Is Nothing), String.Empty, strFieldPrefix)) & "BreakQuantity").ToLower())
            FieldPriceEachIncGst = lstColumns.IndexOf(((If((strFieldPrefix Is Nothing), String.Empty, strFieldPrefix)) & "PriceEachIncGst").ToLower())
            FieldActive = lstColumns.IndexOf(((If((strFieldPrefix Is Nothing), String.Empty, strFieldPrefix)) & "Active").ToLower())
        End Sub

    End Class

    ''' <summary>
    ''' Counts, by action, the rows a merge touched. Total is their sum; for example, 2 inserted, 3
    ''' updated and 1 deleted give 6.
    ''' </summary>
    Public Structure Changes
        Public Total As Integer
        Public Inserted As Integer
        Public Updated As Integer
        Public Deleted As Integer

        Public Sub New(ByVal intInserted As Integer, ByVal intUpdated As Integer, ByVal intDeleted As Integer)
            Total = intInserted + intUpdated + intDeleted
            Inserted = intInserted
            Updated = intUpdated
            Deleted = intDeleted
        End Sub

    End Structure

#End Region

End Class

#End Region


#Region "Asynchronous Code"
Partial Public Class DbPcsPosPriceBreakQuantity

#Region "Custom Methods"
#Region "Life Cycle"
    ''' <summary>
    ''' Same unfiltered count as GetCount, with the scalar awaited.
    ''' </summary>
    Public Shared Async Function GetCountAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        Using scCommand As SqlCommand = CreateCount(astrWhere:=Nothing, aspParams:=Nothing, scConnection:=scConnection, stTransaction:=stTransaction)
            Return CInt(Await LoadFromScalarAsync(scCommand))
        End Using
    End Function

    ''' <summary>
    ''' Same unfiltered, unsorted load as LoadAll, with the reader awaited.
    ''' </summary>
    Public Shared Async Function LoadAllAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of List(Of DbPcsPosPriceBreakQuantity))
        Using scCommand As SqlCommand = CreateSelect(astrWhere:=Nothing, aspParams:=Nothing, astrSort:=Nothing, scConnection:=scConnection, stTransaction:=stTransaction)
            Return Await DbPcsPosPriceBreakQuantity.LoadFromCommandListAsync(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Same parameterised key lookup as LoadByID; the task yields Nothing when no row matches.
    ''' </summary>
    Public Shared Async Function LoadByIDAsync(ByVal gPriceBreakQuantityID As System.Guid, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of DbPcsPosPriceBreakQuantity)
        Using scCommand As SqlCommand = CreateSelect(astrWhere:=New String() {"[PriceBreakQuantityID] = @PriceBreakQuantityID"}, aspParams:=New SqlParameter() {CreateParam("@PriceBreakQuantityID", SqlDbType.UniqueIdentifier, gPriceBreakQuantityID)}, astrSort:=Nothing, scConnection:=scConnection, stTransaction:=stTransaction)
            Return Await DbPcsPosPriceBreakQuantity.LoadFromCommandAsync(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Same insert-or-update choice as Save. The flags are cleared only after the awaited command
    ''' completes without error.
    ''' </summary>
    Public Async Function SaveAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task
        If (m_blnIsNew) Then
            Using scCommand As SqlCommand = CreateInsert(scConnection:=scConnection, stTransaction:=stTransaction)
                SetParamsInsert(scCommand)
                Await scCommand.ExecuteNonQueryAsync()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        ElseIf (m_blnIsDirty) Then
            Using scCommand As SqlCommand = CreateUpdate(scConnection:=scConnection, stTransaction:=stTransaction)
                SetParamsUpdate(scCommand)
                Await scCommand.ExecuteNonQueryAsync()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        End If
    End Function

    ''' <summary>
    ''' A record still flagged new is skipped, as in Delete.
    ''' </summary>
    Public Async Function DeleteAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task
        If (m_blnIsNew) Then Exit Function
        Using scCommand As SqlCommand = CreateDelete(scConnection:=scConnection, stTransaction:=stTransaction)
            SetParamsDelete(scCommand)
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Filters to new or dirty records, as Save does, before one merge with deletion off.
    ''' </summary>
    Public Shared Async Function SaveAsync(ByVal lstRecords As List(Of DbPcsPosPriceBreakQuantity), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
        Dim lnklstChangedRecords As LinkedList(Of DbPcsPosPriceBreakQuantity) = New LinkedList(Of DbPcsPosPriceBreakQuantity)
        For Each oRecord As DbPcsPosPriceBreakQuantity In lstRecords
            If (oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty) Then
                lnklstChangedRecords.AddLast(oRecord)
            End If
        Next
        Return Await BulkMergeAsync(atRecords:=lnklstChangedRecords.ToArray(), blnInsert:=True, blnUpdate:=True, blnDelete:=False, scConnection:=scConnection, stTransaction:=stTransaction)
    End Function

    ''' <summary>
    ''' Same full-table sync as Sync: table rows whose keys are not in the list are deleted, and an
    ''' empty list removes them all.
    ''' </summary>
    Public Shared Async Function SyncAsync(ByVal lstRecords As List(Of DbPcsPosPriceBreakQuantity), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
        Return Await BulkMergeAsync(atRecords:=lstRecords.ToArray(), blnInsert:=True, blnUpdate:=True, blnDelete:=True, scConnection:=scConnection, stTransaction:=stTransaction)
    End Function

    Public Shared Async Function DeleteAsync(ByVal lstRecords As List(Of DbPcsPosPriceBreakQuantity), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        Return Await BulkDeleteAsync(atRecords:=lstRecords.ToArray(), scConnection:=scConnection, stTransaction:=stTransaction)
    End Function

    ''' <summary>
    ''' Follows BulkMerge step for step, awaiting the create, upload and merge. The drop in the
    ''' Finally is the blocking DropSourceTempTable.
    ''' </summary>
    Protected Shared Async Function BulkMergeAsync(ByVal atRecords() As DbPcsPosPriceBreakQuantity, ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Changes)
        Dim exException As Exception = Nothing
        Dim udtChanges As Changes
        Await CreateMergeSourceTempTableAsync(scConnection:=scConnection, stTransaction:=stTransaction)
        Try
            Await UploadMergeRecordsToTempAsync(atRecords:=atRecords, scConnection:=scConnection, stTransaction:=stTransaction)
            Using scCommand As SqlCommand = CreateBulkMerge(blnInsert:=blnInsert, blnUpdate:=blnUpdate, blnDelete:=blnDelete, astrPartitionFields:=Nothing, scConnection:=scConnection, stTransaction:=stTransaction)
                udtChanges = Await ProcessMergeAsync(atRecords:=atRecords, scMerge:=scCommand, scConnection:=scConnection, stTransaction:=stTransaction)
            End Using
        Catch exTemp As Exception
            exException = exTemp
        Finally
            ' Same drop rule as BulkMerge: on success, or on failure without a caller transaction.
            If (exException Is Nothing OrElse stTransaction Is Nothing) Then
                DropSourceTempTable(scConnection:=scConnection, stTransaction:=stTransaction)
            End If
        End Try
        If (exException IsNot Nothing) Then
            Throw exException
        Else
            ' Flags are cleared for every record only after the whole merge succeeded.
            For Each oRecord As DbPcsPosPriceBreakQuantity In atRecords
                oRecord.m_blnIsNew = False
                oRecord.m_blnIsDirty = False
            Next
        End If
        Return udtChanges
    End Function

    ''' <summary>
    ''' Same sequence as BulkDelete, awaiting the create, bulk copy and delete.
    ''' </summary>
    Protected Shared Async Function BulkDeleteAsync(ByVal atRecords() As DbPcsPosPriceBreakQuantity, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Integer)
        Dim exException As Exception = Nothing
        Await CreateDeleteSourceTempTableAsync(scConnection:=scConnection, stTransaction:=stTransaction)
        Try
            Using dtRecords As DataTable = CreateBulkDeleteTable()
                Dim drRow As DataRow
                For Each oRecord As DbPcsPosPriceBreakQuantity In atRecords
                    drRow = dtRecords.NewRow()
                    oRecord.SetRowDelete(drRow)
                    dtRecords.Rows.Add(drRow)
                Next
                Using scBulkCopy As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    scBulkCopy.DestinationTableName = "#Source"
                    For Each dcColumn As DataColumn In dtRecords.Columns
                        scBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                    Next
                    Await scBulkCopy.WriteToServerAsync(dtRecords)
                End Using
            End Using
            Using scCommand As SqlCommand = CreateBulkDelete(scConnection:=scConnection, stTransaction:=stTransaction)
                ' The awaited count is returned after the Finally has dropped #Source.
                Return Await scCommand.ExecuteNonQueryAsync()
            End Using
        Catch exTemp As Exception
            exException = exTemp
        Finally
            If (exException Is Nothing OrElse stTransaction Is Nothing) Then
                DropSourceTempTable(scConnection:=scConnection, stTransaction:=stTransaction)
            End If
        End Try
        If (exException IsNot Nothing) Then
            Throw exException
        End If
    End Function

    ''' <summary>
    ''' Counts the output actions as ProcessMerge does, awaiting each read.
    ''' </summary>
    Protected Shared Async Function ProcessMergeAsync(ByVal atRecords() As DbPcsPosPriceBreakQuantity, ByVal scMerge As SqlCommand, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Changes)
        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer
        Using drChanges As SqlDataReader = Await scMerge.ExecuteReaderAsync()
            Try
                While (Await drChanges.ReadAsync())
                    Select Case CStr(drChanges(0)).ToLowerInvariant()
                        Case "insert" : intInserted += 1
                        Case "update" : intUpdated += 1
                        Case "delete" : intDeleted += 1
                    End Select
                End While
            Finally
                drChanges.Close()
            End Try
        End Using
        Return New Changes(intInserted, intUpdated, intDeleted)
    End Function

    ''' <summary>
    ''' Same upload as UploadMergeRecordsToTemp; the server again numbers __RecordIndex__ from 0.
    ''' </summary>
    Protected Shared Async Function UploadMergeRecordsToTempAsync(ByVal atRecords() As DbPcsPosPriceBreakQuantity, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        Using dtRecords As DataTable = CreateBulkMergeTable()
            Dim drRow As DataRow
            For Each oRecord As DbPcsPosPriceBreakQuantity In atRecords
                drRow = dtRecords.NewRow()
                oRecord.SetRowMerge(drRow)
                dtRecords.Rows.Add(drRow)
            Next
            Using scBulkCopy As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                scBulkCopy.DestinationTableName = "#Source"
                For Each dcColumn As DataColumn In dtRecords.Columns
                    scBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                Next
                Await scBulkCopy.WriteToServerAsync(dtRecords)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Same #Source definition as CreateMergeSourceTempTable, so the two must change together.
    ''' </summary>
    Protected Shared Async Function CreateMergeSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        Dim strSQL As String = "CREATE TABLE [#Source] ([PriceBreakQuantityID] UNIQUEIDENTIFIER, [PriceBreakID] UNIQUEIDENTIFIER, [BreakQuantity] DECIMAL(29,9), [PriceEachIncGst] DECIMAL(29,9), [Active] BIT, [__RecordIndex__] BIGINT IDENTITY(0, 1), " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " BIT NOT NULL)"
        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Same one-column key table as CreateDeleteSourceTempTable.
    ''' </summary>
    Protected Shared Async Function CreateDeleteSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        Dim strSQL As String = "CREATE TABLE [#Source] ([PriceBreakQuantityID] UNIQUEIDENTIFIER)"
        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Awaited counterpart of DropSourceTempTable, with the same throw when no #Source exists.
    ''' </summary>
    Protected Shared Async Function DropSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        Const strSQL As String = "DROP TABLE [#Source]"
        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

#End Region

#Region "Load From Data Reader"
    ''' <summary>
    ''' Returns the awaited raw scalar for the caller to convert.
    ''' </summary>
    Protected Shared Async Function LoadFromScalarAsync(ByVal scCommand As SqlCommand) As Task(Of Object)
        Return Await scCommand.ExecuteScalarAsync()
    End Function

    ''' <summary>
    ''' Like LoadFromCommand, it reads at most one row and yields Nothing for an empty result.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandAsync(ByVal scCommand As SqlCommand) As Task(Of DbPcsPosPriceBreakQuantity)
        Dim oItem As DbPcsPosPriceBreakQuantity = Nothing
        Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync()
            Try
                If (Await drReader.ReadAsync()) Then
                    oItem = New DbPcsPosPriceBreakQuantity(drReader)
                End If
            Finally
                drReader.Close()
            End Try
        End Using
        Return oItem
    End Function

    ''' <summary>
    ''' Like LoadFromCommandList, it yields an empty list rather than Nothing when there are no
    ''' rows.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandListAsync(ByVal scCommand As SqlCommand) As Task(Of List(Of DbPcsPosPriceBreakQuantity))
        Dim lstResults As List(Of DbPcsPosPriceBreakQuantity) = New List(Of DbPcsPosPriceBreakQuantity)
        Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync()
            Try
                While (Await drReader.ReadAsync())
                    lstResults.Add(New DbPcsPosPriceBreakQuantity(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using
        Return lstResults
    End Function

#End Region

#End Region

End Class
#End Region
