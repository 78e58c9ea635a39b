''' <summary>
''' Maps rows of the PosTable SQL Server table to change-tracking objects and moves them between the
''' database and memory, one row at a time or in bulk. Single-row reads build parameterised SELECTs
''' whose column order matches the positional reader constructor, and single-row writes pick INSERT
''' or UPDATE from the new and dirty flags. Bulk Save, Sync and Delete first create a session temp
''' table named #Source, fill it with SqlBulkCopy, and then run one MERGE or joined DELETE against
''' PosTable before dropping #Source. The parameter and data-row setters fill slots by index, so
''' their order must match the command and DataTable builders. Each synchronous operation has an
''' Async twin that follows the same steps.
''' </summary>
Public Class DbPcsPosTable
    Implements System.ComponentModel.INotifyPropertyChanged

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Applied to every command built here, including the temp-table create and drop.
    ''' SqlCommand.CommandTimeout is in seconds.
    ''' </summary>
    Public Const SQLTIMEOUT As Integer = 30
    ''' <summary>
    ''' Name of the extra bit column in both the bulk DataTable and #Source. It carries each
    ''' record's dirty flag so that the MERGE updates only rows marked 1.
    ''' </summary>
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

    ''' <summary>
    ''' Bracket-escaped column names, in the same order that CreateSelect lists them and that the
    ''' positional constructor reads them.
    ''' </summary>
    Public Shared ReadOnly EscapedSelectFields As String() = New String() {"[PosTableID]", "[Location]", "[Name]", "[Capacity]", "[Active]", "[SortOrder]"}

    Private m_gPosTableID As System.Guid
    Private m_strLocation As String
    Private m_strName As String
    Private m_intCapacity As Integer
    Private m_blnActive As Boolean
    ''' <summary>
    ''' SortOrder is the only nullable column. Its empty state is written as DBNull everywhere this
    ''' class sends it to the server.
    ''' </summary>
    Private m_intSortOrder As System.Nullable(Of Integer)

    Public Property PosTableID() As System.Guid
        Get
            Return Me.m_gPosTableID
        End Get
        Set(ByVal gValue As System.Guid)
            ' Object.Equals compares the boxed values, so assigning the same GUID again raises no
            ' PropertyChanged event.
            If System.Object.Equals(Me.m_gPosTableID, gValue) = False Then
                Me.m_gPosTableID = gValue
                Me.RaisePropertyChanged("PosTableID")
            End If
        End Set
    End Property

    Public Property Location() As String
        Get
            Return Me.m_strLocation
        End Get
        Set(ByVal strValue As String)
            ' Only a real change marks the record dirty. Reassigning an equal string, or Nothing
            ' over Nothing, leaves m_blnIsDirty alone, so Save will not issue a needless UPDATE.
            If System.Object.Equals(Me.m_strLocation, strValue) = False Then
                Me.m_strLocation = strValue
                Me.m_blnIsDirty = True
                Me.RaisePropertyChanged("Location")
            End If
        End Set
    End Property
    Public Property Name() As String
        Get
            Return Me.m_strName
        End Get
        Set(ByVal strValue As String)
            If System.Object.Equals(Me.m_strName, strValue) = False Then
                Me.m_strName = strValue
                Me.m_blnIsDirty = True
                Me.RaisePropertyChanged("Name")
            End If
        End Set
    End Property
    Public Property Capacity() As Integer
        Get
            Return Me.m_intCapacity
        End Get
        Set(ByVal intValue As Integer)
            ' Boxed integers compare by value, so setting Capacity from 4 to 4 changes nothing,
            ' while 4 to 6 sets the dirty flag and notifies listeners.
            If System.Object.Equals(Me.m_intCapacity, intValue) = False Then
                Me.m_intCapacity = intValue
                Me.m_blnIsDirty = True
                Me.RaisePropertyChanged("Capacity")
            End If
        End Set
    End Property
    Public Property Active() As Boolean
        Get
            Return Me.m_blnActive
        End Get
        Set(ByVal blnValue As Boolean)
            If System.Object.Equals(Me.m_blnActive, blnValue) = False Then
                Me.m_blnActive = blnValue
                Me.m_blnIsDirty = True
                Me.RaisePropertyChanged("Active")
            End If
        End Set
    End Property
    Public Property SortOrder() As System.Nullable(Of Integer)
        Get
            Return Me.m_intSortOrder
        End Get
        Set(ByVal intValue As System.Nullable(Of Integer))
            ' Two empty nullables count as equal. Going from Nothing to 0 is a change, because a
            ' nullable with a value does not equal one without.
            If System.Object.Equals(Me.m_intSortOrder, intValue) = False Then
                Me.m_intSortOrder = intValue
                Me.m_blnIsDirty = True
                Me.RaisePropertyChanged("SortOrder")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Together these flags drive Save: new means INSERT, not new but dirty means UPDATE, and
    ''' neither means no statement at all. Both are cleared only after the database write succeeds.
    ''' </summary>
    Private m_blnIsNew As Boolean
    Private m_blnIsDirty As Boolean

    ''' <summary>
    ''' Used for records that do not exist in the database yet. The record gets a fresh GUID and is
    ''' flagged new, so the first Save inserts it, and Delete does nothing until that Save has run.
    ''' </summary>
    Public Sub New()
        'This section is used to set defaults for non-null fields and collections,
        '  and should also handle any other defaults that need setting upon object
        '  instantiation
        Me.m_gPosTableID = System.Guid.NewGuid
        Me.m_blnIsNew = True
    End Sub

    ''' <summary>
    ''' Reads the current row by position, so the reader's columns must come in CreateSelect's
    ''' order: ID, Location, Name, Capacity, Active, SortOrder. Both flags stay False, so the record
    ''' counts as existing and clean.
    ''' </summary>
    Protected Sub New(ByVal drReader As Data.SqlClient.SqlDataReader)
        Me.m_gPosTableID = If(drReader(0), New System.Guid)
        Me.m_strLocation = CType(drReader(1), String)
        Me.m_strName = CType(drReader(2), String)
        Me.m_intCapacity = CType(drReader(3), Integer)
        Me.m_blnActive = CType(drReader(4), Boolean)
        ' A NULL SortOrder becomes an empty nullable instead of failing the Integer cast.
        Me.m_intSortOrder = If(drReader.IsDBNull(5) = False, CType(drReader(5), Integer), New System.Nullable(Of Integer))
    End Sub
    ''' <summary>
    ''' Builds a record from a reader of any column layout, using the positions found by Ordinals. A
    ''' position of -1 means the column is absent and the field keeps its default, so an absent ID
    ''' stays the empty GUID. The record is treated as existing and clean, as with the positional
    ''' constructor.
    ''' </summary>
    Public Sub New(ByVal drReader As Data.SqlClient.SqlDataReader, ByVal oOrdinals As Ordinals)
        If oOrdinals.FieldPosTableID > -1 Then
            Me.m_gPosTableID = If(drReader(oOrdinals.FieldPosTableID), New System.Guid)
        End If
        If oOrdinals.FieldLocation > -1 Then
            Me.m_strLocation = CType(drReader(oOrdinals.FieldLocation), String)
        End If
        If oOrdinals.FieldName > -1 Then
            Me.m_strName = CType(drReader(oOrdinals.FieldName), String)
        End If
        If oOrdinals.FieldCapacity > -1 Then
            Me.m_intCapacity = CType(drReader(oOrdinals.FieldCapacity), Integer)
        End If
        If oOrdinals.FieldActive > -1 Then
            Me.m_blnActive = CType(drReader(oOrdinals.FieldActive), Boolean)
        End If
        If oOrdinals.FieldSortOrder > -1 Then
            Me.m_intSortOrder = If(drReader.IsDBNull(oOrdinals.FieldSortOrder) = False, CType(drReader(oOrdinals.FieldSortOrder), Integer), New System.Nullable(Of Integer))
        End If
    End Sub

    ''' <summary>
    ''' Every property setter calls this after storing a changed value. The listener receives the
    ''' property name as the setter passed it.
    ''' </summary>
    Protected Sub RaisePropertyChanged(ByVal strPropertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(strPropertyName))
    End Sub
    Protected Sub SetParamsInsert(ByVal scCommand As System.Data.SqlClient.SqlCommand)
        scCommand.Parameters.Item(0).Value = Me.m_gPosTableID
        scCommand.Parameters.Item(1).Value = Me.m_strLocation
        scCommand.Parameters.Item(2).Value = Me.m_strName
        scCommand.Parameters.Item(3).Value = Me.m_intCapacity
        scCommand.Parameters.Item(4).Value = Me.m_blnActive
        ' Boxing the nullable only when it has a value makes an empty SortOrder go out as SQL
        ' NULL.
        scCommand.Parameters.Item(5).Value = If(Me.m_intSortOrder.HasValue, CType(Me.m_intSortOrder, Object), System.DBNull.Value)
    End Sub
    Protected Sub SetParamsUpdate(ByVal scCommand As System.Data.SqlClient.SqlCommand)
        scCommand.Parameters.Item(0).Value = Me.m_gPosTableID
        scCommand.Parameters.Item(1).Value = Me.m_strLocation
        scCommand.Parameters.Item(2).Value = Me.m_strName
        scCommand.Parameters.Item(3).Value = Me.m_intCapacity
        scCommand.Parameters.Item(4).Value = Me.m_blnActive
        scCommand.Parameters.Item(5).Value = If(Me.m_intSortOrder.HasValue, CType(Me.m_intSortOrder, Object), System.DBNull.Value)
    End Sub
    Protected Sub SetParamsDelete(ByVal scCommand As System.Data.SqlClient.SqlCommand)
        scCommand.Parameters.Item(0).Value = Me.m_gPosTableID
    End Sub

    ''' <summary>
    ''' Fills a row of the table built by CreateBulkMergeTable, by column index. Slot 6 is the
    ''' modified flag, so a clean existing record is matched by the MERGE but not updated.
    ''' </summary>
    Protected Sub SetRowMerge(ByVal drRow As System.Data.DataRow)
        drRow(0) = Me.m_gPosTableID
        drRow(1) = Me.m_strLocation
        drRow(2) = Me.m_strName
        drRow(3) = Me.m_intCapacity
        drRow(4) = Me.m_blnActive
        drRow(5) = If(Me.m_intSortOrder.HasValue, CType(Me.m_intSortOrder, Object), System.DBNull.Value)
        drRow(6) = Me.m_blnIsDirty
    End Sub
    ''' <summary>
    ''' The delete temp table holds only the key, so the ID is the row's single column.
    ''' </summary>
    Protected Sub SetRowDelete(ByVal drRow As System.Data.DataRow)
        drRow(0) = Me.m_gPosTableID
    End Sub

    ''' <summary>
    ''' Runs an unfiltered COUNT(*) over PosTable and casts the scalar result to Integer.
    ''' </summary>
    Public Shared Function GetCount(ByVal scConnection As System.Data.SqlClient.SqlConnection, Optional ByVal stTransaction As System.Data.SqlClient.SqlTransaction = Nothing) As Integer
        Using scCommand As System.Data.SqlClient.SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            GetCount = CType(LoadFromScalar(scCommand), Integer)
        End Using
    End Function
    ''' <summary>
    ''' Returns every PosTable row in server order, with no filter or sort. An empty table gives an
    ''' empty list, not Nothing.
    ''' </summary>
    Public Shared Function LoadAll(ByVal scConnection As System.Data.SqlClient.SqlConnection, Optional ByVal stTransaction As System.Data.SqlClient.SqlTransaction = Nothing) As System.Collections.Generic.List(Of DbPcsPosTable)
        Using scCommand As System.Data.SqlClient.SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            LoadAll = LoadFromCommandList(scCommand)
        End Using
    End Function
    ''' <summary>
    ''' Filters on the ID through a typed parameter. The result is Nothing when no row matches.
    ''' </summary>
    Public Shared Function LoadByID(ByVal gPosTableID As System.Guid, ByVal scConnection As System.Data.SqlClient.SqlConnection, Optional ByVal stTransaction As System.Data.SqlClient.SqlTransaction = Nothing) As DbPcsPosTable
        Using scCommand As System.Data.SqlClient.SqlCommand = CreateSelect(New String() {"[PosTableID] = @PosTableID"}, New System.Data.SqlClient.SqlParameter() {CreateParam("@PosTableID", Data.SqlDbType.UniqueIdentifier, gPosTableID)}, Nothing, scConnection, stTransaction)
            LoadByID = LoadFromCommand(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Sends one statement at most. A new record is inserted even when not dirty, and an unchanged
    ''' existing record causes no round trip. If ExecuteNonQuery throws, the flag resets are skipped
    ''' and the record keeps its state, so a retry sends the same statement.
    ''' </summary>
    Public Sub Save(ByVal scConnection As System.Data.SqlClient.SqlConnection, Optional ByVal stTransaction As System.Data.SqlClient.SqlTransaction = Nothing)
        If Me.m_blnIsNew = True Then
            Using scCommand As System.Data.SqlClient.SqlCommand = CreateInsert(scConnection, stTransaction)
                Me.SetParamsInsert(scCommand)
                scCommand.ExecuteNonQuery()
                Me.m_blnIsNew = False
                Me.m_blnIsDirty = False
            End Using
        ElseIf Me.m_blnIsDirty = True Then
            Using scCommand As System.Data.SqlClient.SqlCommand = CreateUpdate(scConnection, stTransaction)
                Me.SetParamsUpdate(scCommand)
                scCommand.ExecuteNonQuery()
                Me.m_blnIsNew = False
                Me.m_blnIsDirty = False
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Only records that came from the database or were saved are deleted. The flags are left as
    ''' they are, so a later Save of the same object would issue an UPDATE against a row that no
    ''' longer exists.
    ''' </summary>
    Public Sub Delete(ByVal scConnection As System.Data.SqlClient.SqlConnection, Optional ByVal stTransaction As System.Data.SqlClient.SqlTransaction = Nothing)
        If Me.m_blnIsNew = False Then
            Using scCommand As System.Data.SqlClient.SqlCommand = CreateDelete(scConnection, stTransaction)
                Me.SetParamsDelete(scCommand)
                scCommand.ExecuteNonQuery()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Uploads only new or dirty records. For example, if 5 records hold 2 new and 1 edited, 3 rows
    ''' reach #Source and the other 2 are neither sent nor changed. Delete is off, so rows missing
    ''' from the list remain in PosTable.
    ''' </summary>
    Public Shared Function Save(ByVal lstRecords As System.Collections.Generic.List(Of DbPcsPosTable), ByVal scConnection As System.Data.SqlClient.SqlConnection, Optional ByVal stTransaction As System.Data.SqlClient.SqlTransaction = Nothing) As Changes
        Dim llToMerge As New System.Collections.Generic.LinkedList(Of DbPcsPosTable)
        For Each otCurrent As DbPcsPosTable In lstRecords
            If otCurrent.m_blnIsNew = True OrElse otCurrent.m_blnIsDirty = True Then
                llToMerge.AddLast(otCurrent)
            End If
        Next
        Return BulkMerge(llToMerge.ToArray, True, True, False, scConnection, stTransaction)
    End Function
    ''' <summary>
    ''' Uploads every record and enables the MERGE's delete branch with no partition fields, so any
    ''' PosTable row whose ID is not in the list is deleted. An empty list therefore deletes every
    ''' row. Clean records still go up, with modified flag 0, which keeps their rows from being
    ''' deleted without rewriting them.
    ''' </summary>
    Public Shared Function Sync(ByVal lstRecords As System.Collections.Generic.List(Of DbPcsPosTable), ByVal scConnection As System.Data.SqlClient.SqlConnection, Optional ByVal stTransaction As System.Data.SqlClient.SqlTransaction = Nothing) As Changes
        Return BulkMerge(lstRecords.ToArray, True, True, True, scConnection, stTransaction)
    End Function
    ''' <summary>
    ''' Deletes by ID through the bulk path and returns the row count from the DELETE statement.
    ''' </summary>
    Public Shared Function Delete(ByVal lstRecords As System.Collections.Generic.List(Of DbPcsPosTable), ByVal scConnection As System.Data.SqlClient.SqlConnection, Optional ByVal stTransaction As System.Data.SqlClient.SqlTransaction = Nothing) As Integer
        Return BulkDelete(lstRecords.ToArray, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' The steps must run in this order: create #Source, upload, MERGE, drop. The temp table is
    ''' created outside the Try, so a failed CREATE propagates directly and no drop is attempted.
    ''' #Source is a fixed name for the connection's session, so starting a second bulk operation on
    ''' the same connection while one is running makes its CREATE fail.
    ''' </summary>
    Protected Shared Function BulkMerge(ByVal atRecords As DbPcsPosTable(), ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction) As Changes
        Dim xException As System.Exception = Nothing

        'Create temp tables
        CreateMergeSourceTempTable(scConnection, stTransaction)

        'Upload all records using SqlBulkCopy to temp table
        Try
            UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)

            'Then use a MERGE command to upsert to the destination table (with optional DELETE)
            Using scMerge As System.Data.SqlClient.SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                ' The function's result is assigned here, inside the Using. It is only returned
                ' when nothing threw afterwards.
                BulkMerge = ProcessMerge(atRecords, scMerge, scConnection, stTransaction)
            End Using
        Catch ex As System.Exception
            xException = ex
        Finally
            'Drop temp tables
            If xException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try
        ' Once the failure is rethrown, the record flags below are not reset, so the records still
        ' show as new or dirty and can be submitted again.
        If xException IsNot Nothing Then Throw xException

        'Set all merged records to be not new and not dirty
        For Each otRecord As DbPcsPosTable In atRecords
            otRecord.m_blnIsNew = False
            otRecord.m_blnIsDirty = False
        Next
    End Function
    ''' <summary>
    ''' Uses the same create, upload, execute and drop pattern as BulkMerge, but with a one-column
    ''' #Source that holds only IDs.
    ''' </summary>
    Protected Shared Function BulkDelete(ByVal atRecords As DbPcsPosTable(), ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction) As Integer
        Dim xException As System.Exception = Nothing

        'Create temp tables
        CreateDeleteSourceTempTable(scConnection, stTransaction)

        'Upload all records using SqlBulkCopy to temp table
        Try
            Using dtBulk As System.Data.DataTable = CreateBulkDeleteTable()
                Dim drRow As System.Data.DataRow
                For Each otRecord As DbPcsPosTable In atRecords
                    drRow = dtBulk.NewRow
                    otRecord.SetRowDelete(drRow)
                    dtBulk.Rows.Add(drRow)
                Next

                ' Bulk copy joins the caller's transaction when one is given. The server rejects
                ' the copy when the connection has an open transaction that is not passed here.
                Using sbcCopy As New System.Data.SqlClient.SqlBulkCopy(scConnection, Data.SqlClient.SqlBulkCopyOptions.Default, stTransaction)
                    sbcCopy.DestinationTableName = "#Source"
                    For Each dcColumn As System.Data.DataColumn In dtBulk.Columns
                        sbcCopy.ColumnMappings.Add(New System.Data.SqlClient.SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                    Next
                    sbcCopy.WriteToServer(dtBulk)
                End Using
            End Using

            'Then use a DELETE command to delete from the destination table
            Using scDelete As System.Data.SqlClient.SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                ' Returning from inside the Try still runs the Finally, so the temp table is
                ' dropped before the count reaches the caller.
                Return scDelete.ExecuteNonQuery()
            End Using
        Catch ex As System.Exception
            xException = ex
        Finally
            'Drop temp tables
            If xException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try
        ' Control reaches this point only after a caught exception, which is then rethrown.
        If xException IsNot Nothing Then Throw xException
    End Function
    ''' <summary>
    ''' Counts the rows the MERGE wrote to its OUTPUT table. Each row's first column holds the
    ''' $action text, so one updated and two deleted rows give Changes(0, 1, 2), with a Total of 3.
    ''' </summary>
    Protected Shared Function ProcessMerge(ByVal atRecords As DbPcsPosTable(), ByVal scMerge As System.Data.SqlClient.SqlCommand, ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction) As Changes
        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer

        'Parse MERGE output
        Using drReader As System.Data.SqlClient.SqlDataReader = scMerge.ExecuteReader
            Try
                While drReader.Read
                    ' $action comes back in upper case. Lower-casing it with the invariant culture
                    ' makes the match independent of case and locale. Any other value is ignored.
                    Select Case CType(drReader(0), String).ToLowerInvariant()
                        Case "insert"
                            intInserted += 1
                        Case "update"
                            intUpdated += 1
                        Case "delete"
                            intDeleted += 1
                    End Select
                End While
            Finally
                drReader.Close()
            End Try
        End Using

        Return New Changes(intInserted, intUpdated, intDeleted)
    End Function
    ''' <summary>
    ''' Copies the records into #Source in array order. Columns map by name, and the identity column
    ''' __RecordIndex__ is never mapped, so the server numbers the uploaded rows 0, 1, 2 and onward.
    ''' </summary>
    Protected Shared Sub UploadMergeRecordsToTemp(ByVal atRecords As DbPcsPosTable(), ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction)
        Dim drRow As System.Data.DataRow

        Using dtBulk As System.Data.DataTable = CreateBulkMergeTable()
            For Each otRecord As DbPcsPosTable In atRecords
                drRow = dtBulk.NewRow
                otRecord.SetRowMerge(drRow)
                dtBulk.Rows.Add(drRow)
            Next

            Using sbcCopy As New System.Data.SqlClient.SqlBulkCopy(scConnection, Data.SqlClient.SqlBulkCopyOptions.Default, stTransaction)
                sbcCopy.DestinationTableName = "#Source"
                For Each dcColumn As System.Data.DataColumn In dtBulk.Columns
                    sbcCopy.ColumnMappings.Add(New System.Data.SqlClient.SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                Next
                sbcCopy.WriteToServer(dtBulk)
            End Using
        End Using
    End Sub

    Protected Shared Sub CreateMergeSourceTempTable(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction)
        Dim strSql As String
        ' Column names must match CreateBulkMergeTable, since bulk copy maps by name.
        ' __RecordIndex__ starts at 0 and rises by 1, so each row keeps its position in the
        ' upload. __MODIFIED__ is NOT NULL, so every uploaded row must carry a flag, and
        ' SetRowMerge always sets one.
        strSql = "CREATE TABLE [#Source] ([PosTableID] UNIQUEIDENTIFIER, [Location] NVARCHAR(MAX), [Name] NVARCHAR(MAX), [Capacity] INT, [Active] BIT, [SortOrder] INT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
        Using scCommand As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub
    Protected Shared Sub CreateDeleteSourceTempTable(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction)
        Dim strSql As String
        ' The delete path needs only the key column. Its name must match CreateBulkDeleteTable.
        strSql = "CREATE TABLE [#Source] ([PosTableID] UNIQUEIDENTIFIER)"
        Using scCommand As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub
    ''' <summary>
    ''' A local temp table belongs to its session. Dropping it lets the same connection create
    ''' #Source again for the next bulk call.
    ''' </summary>
    Protected Shared Sub DropSourceTempTable(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction)
        Dim strSql As String
        strSql = "DROP TABLE [#Source]"
        Using scCommand As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Column order here fixes the indexes that SetRowMerge writes, and column names must match
    ''' #Source for the bulk-copy mapping. The DataTable's own name is not where the data goes; the
    ''' bulk copy target is set separately.
    ''' </summary>
    Protected Shared Function CreateBulkMergeTable() As System.Data.DataTable
        Dim dtTable As New System.Data.DataTable("PosTable")
        dtTable.Columns.Add("PosTableID", GetType(System.Guid))
        dtTable.Columns.Add("Location", GetType(String))
        dtTable.Columns.Add("Name", GetType(String))
        dtTable.Columns.Add("Capacity", GetType(Integer))
        dtTable.Columns.Add("Active", GetType(Boolean))
        dtTable.Columns.Add("SortOrder", GetType(Integer))
        dtTable.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        Return dtTable
    End Function
    ''' <summary>
    ''' A single key column, filled by SetRowDelete.
    ''' </summary>
    Protected Shared Function CreateBulkDeleteTable() As System.Data.DataTable
        Dim dtTable As New System.Data.DataTable("PosTable")
        dtTable.Columns.Add("PosTableID", GetType(System.Guid))
        Return dtTable
    End Function

    ''' <summary>
    ''' Returns the raw first column of the first row, or Nothing when there are no rows. Callers do
    ''' their own casting.
    ''' </summary>
    Protected Shared Function LoadFromScalar(ByVal scCommand As System.Data.SqlClient.SqlCommand) As Object
        Return scCommand.ExecuteScalar
    End Function
    ''' <summary>
    ''' Only the first row is read, and any further rows are ignored. With no rows the result is
    ''' Nothing.
    ''' </summary>
    Protected Shared Function LoadFromCommand(ByVal scCommand As System.Data.SqlClient.SqlCommand) As DbPcsPosTable
        Using drReader As System.Data.SqlClient.SqlDataReader = scCommand.ExecuteReader
            Try
                If drReader.Read Then
                    LoadFromCommand = New DbPcsPosTable(drReader)
                Else
                    LoadFromCommand = Nothing
                End If
            Finally
                drReader.Close()
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Builds one record per row with the positional constructor, so the command must select
    ''' columns in CreateSelect's order.
    ''' </summary>
    Protected Shared Function LoadFromCommandList(ByVal scCommand As System.Data.SqlClient.SqlCommand) As System.Collections.Generic.List(Of DbPcsPosTable)
        LoadFromCommandList = New System.Collections.Generic.List(Of DbPcsPosTable)
        Using drReader As System.Data.SqlClient.SqlDataReader = scCommand.ExecuteReader
            Try
                While drReader.Read
                    LoadFromCommandList.Add(New DbPcsPosTable(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using
    End Function

    Protected Shared Function CreateParam(ByVal strName As String, ByVal sdtType As Data.SqlDbType, ByVal objValue As Object) As System.Data.SqlClient.SqlParameter
        Return New System.Data.SqlClient.SqlParameter(strName, sdtType) With {.Value = objValue}
    End Function
    Protected Shared Function CreateCount(ByVal astrWhere As String(), ByVal aspParams As System.Data.SqlClient.SqlParameter(), ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction) As System.Data.SqlClient.SqlCommand
        Dim strSql As String
        Dim scCommand As System.Data.SqlClient.SqlCommand

        strSql = "SELECT COUNT(*)" & vbCrLf & _
                 "FROM [PosTable]"
        If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then
            strSql &= vbCrLf & _
                      "WHERE (" & String.Join(")" & vbCrLf & _
                                              "AND (", astrWhere) & ")"
        End If

        scCommand = New System.Data.SqlClient.SqlCommand(strSql, scConnection, stTransaction)
        scCommand.CommandTimeout = SQLTIMEOUT
        If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then
            scCommand.Parameters.AddRange(aspParams)
        End If
        Return scCommand
    End Function
    Protected Shared Function CreateSelect(ByVal astrWhere As String(), ByVal aspParams As System.Data.SqlClient.SqlParameter(), ByVal astrSort As String(), ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction) As System.Data.SqlClient.SqlCommand
        ' A limit of -1 leaves out the TOP clause.
        Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)
    End Function
    Protected Shared Function CreateSelect(ByVal astrWhere As String(), ByVal aspParams As System.Data.SqlClient.SqlParameter(), ByVal astrSort As String(), ByVal intLimit As Integer, ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction) As System.Data.SqlClient.SqlCommand
        Dim strSql As String
        Dim scCommand As System.Data.SqlClient.SqlCommand

        ' Any negative limit means no limit. A limit of 0 produces TOP (0), which returns no rows,
        ' and a limit of 10 produces SELECT TOP (10).
        If intLimit < 0 Then
            strSql = "SELECT "
        Else
            strSql = "SELECT TOP (" & intLimit & ") "
        End If

        ' This column order is the contract relied on by the positional constructor and by
        ' LoadFromCommand and LoadFromCommandList.
        strSql &= "[PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder]" & vbCrLf & _
                 "FROM [PosTable]"
        If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then
            strSql &= vbCrLf & _
                      "WHERE (" & String.Join(")" & vbCrLf & _
                                              "AND (", astrWhere) & ")"
        End If
        ' Sort terms are joined with commas exactly as given, so each term may carry its own ASC
        ' or DESC.
        If astrSort IsNot Nothing AndAlso astrSort.Length > 0 Then
            strSql &= vbCrLf & _
                      "ORDER BY " & String.Join(", ", astrSort)
        End If

        scCommand = New System.Data.SqlClient.SqlCommand(strSql, scConnection, stTransaction)
        scCommand.CommandTimeout = SQLTIMEOUT
        If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then
            scCommand.Parameters.AddRange(aspParams)
        End If
        Return scCommand
    End Function
    ''' <summary>
    ''' Parameters are created without values. SetParamsInsert fills them later by index, so the
    ''' order in which they are added here is the order it relies on.
    ''' </summary>
    Protected Shared Function CreateInsert(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction) As System.Data.SqlClient.SqlCommand
        Dim strSql As String
        Dim scCommand As System.Data.SqlClient.SqlCommand
        strSql = "INSERT INTO [PosTable] ([PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder])" & vbCrLf & _
                 "VALUES (@PosTableID, @Location, @Name, @Capacity, @Active, @SortOrder)"
        scCommand = New System.Data.SqlClient.SqlCommand(strSql, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }
        scCommand.Parameters.Add("@PosTableID", Data.SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@Location", Data.SqlDbType.NVarChar)
        scCommand.Parameters.Add("@Name", Data.SqlDbType.NVarChar)
        scCommand.Parameters.Add("@Capacity", Data.SqlDbType.Int)
        scCommand.Parameters.Add("@Active", Data.SqlDbType.Bit)
        scCommand.Parameters.Add("@SortOrder", Data.SqlDbType.Int)
        Return scCommand
    End Function
    ''' <summary>
    ''' The key is not in the SET list, so an UPDATE never changes a row's ID. Updating no row,
    ''' because the ID is absent, raises no error here.
    ''' </summary>
    Protected Shared Function CreateUpdate(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction) As System.Data.SqlClient.SqlCommand
        Dim strSql As String
        Dim scCommand As System.Data.SqlClient.SqlCommand
        strSql = "UPDATE [PosTable]" & vbCrLf & _
                 "SET [Location] = @Location, [Name] = @Name, [Capacity] = @Capacity, [Active] = @Active, [SortOrder] = @SortOrder" & vbCrLf & _
                 "WHERE ([PosTableID] = @PosTableID)"
        scCommand = New System.Data.SqlClient.SqlCommand(strSql, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }
        scCommand.Parameters.Add("@PosTableID", Data.SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@Location", Data.SqlDbType.NVarChar)
        scCommand.Parameters.Add("@Name", Data.SqlDbType.NVarChar)
        scCommand.Parameters.Add("@Capacity", Data.SqlDbType.Int)
        scCommand.Parameters.Add("@Active", Data.SqlDbType.Bit)
        scCommand.Parameters.Add("@SortOrder", Data.SqlDbType.Int)
        Return scCommand
    End Function
    ''' <summary>
    ''' Takes one parameter, which SetParamsDelete fills as index 0.
    ''' </summary>
    Protected Shared Function CreateDelete(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction) As System.Data.SqlClient.SqlCommand
        Dim strSql As String
        Dim scCommand As System.Data.SqlClient.SqlCommand
        strSql = "DELETE FROM [PosTable]" & vbCrLf & _
                 "WHERE [PosTableID] = @PosTableID"
        scCommand = New System.Data.SqlClient.SqlCommand(strSql, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }
        scCommand.Parameters.Add("@PosTableID", Data.SqlDbType.UniqueIdentifier)
        Return scCommand
    End Function
    Protected Shared Function CreateBulkMerge(ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal astrPartitionFields As String(), ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction) As System.Data.SqlClient.SqlCommand
        Dim strSql As String

        ' The ON test treats two NULL IDs as a match, which plain equality would not. Rows are
        ' otherwise paired only by equal GUIDs.
        strSql = "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbCrLf & _
                 "MERGE INTO [PosTable] AS d" & vbCrLf & _
                 "USING [#Source] AS s" & vbCrLf & _
                 "ON (((d.[PosTableID] IS NOT NULL AND s.[PosTableID] IS NOT NULL AND d.[PosTableID] = s.[PosTableID]) OR (d.[PosTableID] IS NULL AND s.[PosTableID] IS NULL)))" & vbCrLf

        ' Partition fields narrow the match with equality on each escaped column. For example
        ' {"Location"} appends AND (d.[Location] = s.[Location]).
        If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
            strSql &= "AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField As String) "d." & EscapeSqlName(strField) & " = s." & EscapeSqlName(strField)).ToArray) & ")" & vbCrLf
        End If

        If blnInsert = True Then
            ' Inserts whenever the ID is not found in PosTable, whatever the modified flag says,
            ' so a new record with no edits is still written.
            strSql &= "WHEN NOT MATCHED BY TARGET" & vbCrLf & _
                      "    THEN INSERT ([PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder])" & vbCrLf & _
                      "    VALUES (s.[PosTableID], s.[Location], s.[Name], s.[Capacity], s.[Active], s.[SortOrder])" & vbCrLf
        End If
        If blnDelete = True Then
            If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
                ' With partition fields, only unmatched target rows whose partition columns equal
                ' the given @parameters are deleted, so rows outside the partition survive a Sync.
                strSql &= "WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField As String) "d." & EscapeSqlName(strField) & " = @" & strField).ToArray) & ")" & vbCrLf
            Else
                strSql &= "WHEN NOT MATCHED BY SOURCE" & vbCrLf
            End If
            strSql &= "    THEN DELETE" & vbCrLf
        End If
        If blnUpdate = True Then
            ' The update branch fires only for rows flagged 1. For example, in a Sync of one new,
            ' one edited and one clean record against a table of 4 rows, 2 of which are absent
            ' from the list, the output is 1 insert, 1 update and 2 deletes.
            strSql &= "WHEN MATCHED AND " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & vbCrLf & _
                      "    THEN UPDATE SET d.[Location] = s.[Location], d.[Name] = s.[Name], d.[Capacity] = s.[Capacity], d.[Active] = s.[Active], d.[SortOrder] = s.[SortOrder]" & vbCrLf
        End If
        ' The record index is output alongside each action. For deleted rows there is no source
        ' row, so the index is NULL.
        strSql &= "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbCrLf
        strSql &= "SELECT * FROM @Output"

        Return New System.Data.SqlClient.SqlCommand(strSql, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }
    End Function
    ''' <summary>
    ''' Deletes every PosTable row whose ID appears in #Source, using the same NULL-aware match as
    ''' the MERGE. IDs that are not in the table are simply skipped.
    ''' </summary>
    Protected Shared Function CreateBulkDelete(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction) As System.Data.SqlClient.SqlCommand
        Dim strSql As String
        strSql = "DELETE d" & vbCrLf & _
                 "FROM [PosTable] d" & vbCrLf & _
                 "INNER JOIN [#Source] s ON (((d.[PosTableID] IS NOT NULL AND s.[PosTableID] IS NOT NULL AND d.[PosTableID] = s.[PosTableID]) OR (d.[PosTableID] IS NULL AND s.[PosTableID] IS NULL)))"
        Return New System.Data.SqlClient.SqlCommand(strSql, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }
    End Function

    ''' <summary>
    ''' Closing brackets are doubled so a name cannot end the quoting early: a]b becomes [a]]b].
    ''' </summary>
    Protected Shared Function EscapeSqlName(ByVal strName As String) As String
        Return "[" & strName.Replace("]", "]]") & "]"
    End Function

#Region " Selector Methods "

    ''' <summary>
    ''' Returns only active rows, ordered by SortOrder and then by Name. In SQL Server ascending
    ''' order, NULL SortOrder values come first.
    ''' </summary>
    Public Shared Function LoadAllActiveSorted(ByVal scConnection As System.Data.SqlClient.SqlConnection, Optional ByVal stTransaction As System.Data.SqlClient.SqlTransaction = Nothing) As System.Collections.Generic.List(Of DbPcsPosTable)
        Using scCommand As System.Data.SqlClient.SqlCommand = CreateSelect(New String() {"[Active] = 1"}, Nothing, New String() {"[SortOrder] ASC", "[Name] ASC"}, scConnection, stTransaction)
            LoadAllActiveSorted = LoadFromCommandList(scCommand)
        End Using
    End Function

#End Region

#Region " Helper Classes "

    ''' <summary>
    ''' Finds the reader positions of this class's columns once, so the Ordinals constructor of
    ''' DbPcsPosTable can read rows from queries whose layout differs from CreateSelect's.
    ''' </summary>
    Public NotInheritable Class Ordinals

        Public FieldPosTableID As Integer
        Public FieldLocation As Integer
        Public FieldName As Integer
        Public FieldCapacity As Integer
        Public FieldActive As Integer
        Public FieldSortOrder As Integer

        ''' <summary>
        ''' Names are compared in lower case, so matching ignores case. IndexOf returns the first
        ''' match, or -1 when the column is missing. With the prefix pt_, for example, the ID is
        ''' looked up as pt_postableid.
        ''' </summary>
        Public Sub New(ByVal drReader As System.Data.SqlClient.SqlDataReader, Optional ByVal strFieldPrefix As String = Nothing)
            Dim lstFields As New System.Collections.Generic.List(Of String)
            Dim intField As Integer

            For intField = 0 To drReader.FieldCount - 1
                lstFields.Add(drReader.GetName(intField).ToLower())
            Next

            Me.FieldPosTableID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "PosTableID").ToLower())
            Me.FieldLocation = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "Location").ToLower())
            Me.FieldName = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "Name").ToLower())
            Me.FieldCapacity = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "Capacity").ToLower())
            Me.FieldActive = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "Active").ToLower())
            Me.FieldSortOrder = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "SortOrder").ToLower())
        End Sub

    End Class

    ''' <summary>
    ''' Holds the MERGE action counts that the bulk save and sync methods return.
    ''' </summary>
    Public Structure Changes

        Public Total As Integer
        Public Inserted As Integer
        Public Updated As Integer
        Public Deleted As Integer

        Public Sub New(ByVal intInserted As Integer, ByVal intUpdated As Integer, ByVal intDeleted As Integer)
            ' Total is the sum of the three counts, fixed when the value is built. It does not
            ' follow later edits to the individual fields.
            Me.Total = intInserted + intUpdated + intDeleted
            Me.Inserted = intInserted
            Me.Updated = intUpdated
            Me.Deleted = intDeleted
        End Sub

    End Structure

#End Region

#Region " Async Methods "

    ''' <summary>
    ''' The awaited scalar is cast to Integer, as in GetCount.
    ''' </summary>
    Public Shared Async Function GetCountAsync(ByVal scConnection As System.Data.SqlClient.SqlConnection, Optional ByVal stTransaction As System.Data.SqlClient.SqlTransaction = Nothing) As System.Threading.Tasks.Task(Of Integer)
        Using scCommand As System.Data.SqlClient.SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return CType(Await LoadFromScalarAsync(scCommand), Integer)
        End Using
    End Function
    Public Shared Async Function LoadAllAsync(ByVal scConnection As System.Data.SqlClient.SqlConnection, Optional ByVal stTransaction As System.Data.SqlClient.SqlTransaction = Nothing) As System.Threading.Tasks.Task(Of System.Collections.Generic.List(Of DbPcsPosTable))
        Using scCommand As System.Data.SqlClient.SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return Await LoadFromCommandListAsync(scCommand)
        End Using
    End Function
    ''' <summary>
    ''' The reader and command stay open until the awaited load completes, because the Await sits
    ''' inside the Using.
    ''' </summary>
    Public Shared Async Function LoadByIDAsync(ByVal gPosTableID As System.Guid, ByVal scConnection As System.Data.SqlClient.SqlConnection, Optional ByVal stTransaction As System.Data.SqlClient.SqlTransaction = Nothing) As System.Threading.Tasks.Task(Of DbPcsPosTable)
        Using scCommand As System.Data.SqlClient.SqlCommand = CreateSelect(New String() {"[PosTableID] = @PosTableID"}, New System.Data.SqlClient.SqlParameter() {CreateParam("@PosTableID", Data.SqlDbType.UniqueIdentifier, gPosTableID)}, Nothing, scConnection, stTransaction)
            Return Await LoadFromCommandAsync(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Follows the same rules as Save: the flags reset only after the awaited statement finishes
    ''' without throwing.
    ''' </summary>
    Public Async Function SaveAsync(ByVal scConnection As System.Data.SqlClient.SqlConnection, Optional ByVal stTransaction As System.Data.SqlClient.SqlTransaction = Nothing) As System.Threading.Tasks.Task
        If Me.m_blnIsNew = True Then
            Using scCommand As System.Data.SqlClient.SqlCommand = CreateInsert(scConnection, stTransaction)
                Me.SetParamsInsert(scCommand)
                Await scCommand.ExecuteNonQueryAsync()
                Me.m_blnIsNew = False
                Me.m_blnIsDirty = False
            End Using
        ElseIf Me.m_blnIsDirty = True Then
            Using scCommand As System.Data.SqlClient.SqlCommand = CreateUpdate(scConnection, stTransaction)
                Me.SetParamsUpdate(scCommand)
                Await scCommand.ExecuteNonQueryAsync()
                Me.m_blnIsNew = False
                Me.m_blnIsDirty = False
            End Using
        End If
    End Function
    ''' <summary>
    ''' Like Delete, this does nothing for a record that was never saved and leaves its flags
    ''' unchanged.
    ''' </summary>
    Public Async Function DeleteAsync(ByVal scConnection As System.Data.SqlClient.SqlConnection, Optional ByVal stTransaction As System.Data.SqlClient.SqlTransaction = Nothing) As System.Threading.Tasks.Task
        If Me.m_blnIsNew = False Then
            Using scCommand As System.Data.SqlClient.SqlCommand = CreateDelete(scConnection, stTransaction)
                Me.SetParamsDelete(scCommand)
                Await scCommand.ExecuteNonQueryAsync()
            End Using
        End If
    End Function

    ''' <summary>
    ''' Filters to new or dirty records exactly as Save does before the asynchronous bulk merge.
    ''' </summary>
    Public Shared Async Function SaveAsync(ByVal lstRecords As System.Collections.Generic.List(Of DbPcsPosTable), ByVal scConnection As System.Data.SqlClient.SqlConnection, Optional ByVal stTransaction As System.Data.SqlClient.SqlTransaction = Nothing) As System.Threading.Tasks.Task(Of Changes)
        Dim llToMerge As New System.Collections.Generic.LinkedList(Of DbPcsPosTable)
        For Each otCurrent As DbPcsPosTable In lstRecords
            If otCurrent.m_blnIsNew = True OrElse otCurrent.m_blnIsDirty = True Then
                llToMerge.AddLast(otCurrent)
            End If
        Next
        Return Await BulkMergeAsync(llToMerge.ToArray, True, True, False, scConnection, stTransaction)
    End Function
    ''' <summary>
    ''' Deletes every PosTable row that is absent from the list, exactly as Sync does.
    ''' </summary>
    Public Shared Async Function SyncAsync(ByVal lstRecords As System.Collections.Generic.List(Of DbPcsPosTable), ByVal scConnection As System.Data.SqlClient.SqlConnection, Optional ByVal stTransaction As System.Data.SqlClient.SqlTransaction = Nothing) As System.Threading.Tasks.Task(Of Changes)
        Return Await BulkMergeAsync(lstRecords.ToArray, True, True, True, scConnection, stTransaction)
    End Function
    Public Shared Async Function DeleteAsync(ByVal lstRecords As System.Collections.Generic.List(Of DbPcsPosTable), ByVal scConnection As System.Data.SqlClient.SqlConnection, Optional ByVal stTransaction As System.Data.SqlClient.SqlTransaction = Nothing) As System.Threading.Tasks.Task(Of Integer)
        Return Await BulkDeleteAsync(lstRecords.ToArray, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Mirrors BulkMerge step by step. cChanges is assigned only inside the Try and is read only
    ''' when nothing was caught.
    ''' </summary>
    Protected Shared Async Function BulkMergeAsync(ByVal atRecords As DbPcsPosTable(), ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction) As System.Threading.Tasks.Task(Of Changes)
        Dim xException As System.Exception = Nothing
        Dim cChanges As Changes

        'Create temp tables
        Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)

        'Upload all records using SqlBulkCopy to temp table
        Try
            Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)

            'Then use a MERGE command to upsert to the destination table (with optional DELETE)
            Using scMerge As System.Data.SqlClient.SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                cChanges = Await ProcessMergeAsync(atRecords, scMerge, scConnection, stTransaction)
            End Using
        Catch ex As System.Exception
            xException = ex
        Finally
            'Drop temp tables
            If xException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try
        If xException IsNot Nothing Then Throw xException

        'Set all merged records to be not new and not dirty
        For Each otRecord As DbPcsPosTable In atRecords
            otRecord.m_blnIsNew = False
            otRecord.m_blnIsDirty = False
        Next
        Return cChanges
    End Function
    ''' <summary>
    ''' Mirrors BulkDelete: IDs are uploaded to #Source, then the rows are deleted through the join.
    ''' </summary>
    Protected Shared Async Function BulkDeleteAsync(ByVal atRecords As DbPcsPosTable(), ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction) As System.Threading.Tasks.Task(Of Integer)
        Dim xException As System.Exception = Nothing

        'Create temp tables
        Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)

        'Upload all records using SqlBulkCopy to temp table
        Try
            Using dtBulk As System.Data.DataTable = CreateBulkDeleteTable()
                Dim drRow As System.Data.DataRow
                For Each otRecord As DbPcsPosTable In atRecords
                    drRow = dtBulk.NewRow
                    otRecord.SetRowDelete(drRow)
                    dtBulk.Rows.Add(drRow)
                Next

                Using sbcCopy As New System.Data.SqlClient.SqlBulkCopy(scConnection, Data.SqlClient.SqlBulkCopyOptions.Default, stTransaction)
                    sbcCopy.DestinationTableName = "#Source"
                    For Each dcColumn As System.Data.DataColumn In dtBulk.Columns
                        sbcCopy.ColumnMappings.Add(New System.Data.SqlClient.SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                    Next
                    Await sbcCopy.WriteToServerAsync(dtBulk)
                End Using
            End Using

            'Then use a DELETE command to delete from the destination table
            Using scDelete As System.Data.SqlClient.SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                ' The count is returned from inside the Try, and the Finally still drops #Source
                ' first.
                Return Await scDelete.ExecuteNonQueryAsync()
            End Using
        Catch ex As System.Exception
            xException = ex
        Finally
            'Drop temp tables
            If xException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try
        If xException IsNot Nothing Then Throw xException
    End Function
    ''' <summary>
    ''' Counts OUTPUT actions the same way as ProcessMerge, reading the rows with awaited ReadAsync
    ''' calls.
    ''' </summary>
    Protected Shared Async Function ProcessMergeAsync(ByVal atRecords As DbPcsPosTable(), ByVal scMerge As System.Data.SqlClient.SqlCommand, ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction) As System.Threading.Tasks.Task(Of Changes)
        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer

        'Parse MERGE output
        Using drReader As System.Data.SqlClient.SqlDataReader = Await scMerge.ExecuteReaderAsync
            Try
                While Await drReader.ReadAsync
                    Select Case CType(drReader(0), String).ToLowerInvariant()
                        Case "insert"
                            intInserted += 1
                        Case "update"
                            intUpdated += 1
                        Case "delete"
                            intDeleted += 1
                    End Select
                End While
            Finally
                drReader.Close()
            End Try
        End Using

        Return New Changes(intInserted, intUpdated, intDeleted)
    End Function
    ''' <summary>
    ''' Builds the same DataTable as UploadMergeRecordsToTemp and writes it to #Source with
    ''' WriteToServerAsync. The records are read before the first await.
    ''' </summary>
    Protected Shared Async Function UploadMergeRecordsToTempAsync(ByVal atRecords As DbPcsPosTable(), ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction) As System.Threading.Tasks.Task
        Dim drRow As System.Data.DataRow

        Using dtBulk As System.Data.DataTable = CreateBulkMergeTable()
            For Each otRecord As DbPcsPosTable In atRecords
                drRow = dtBulk.NewRow
                otRecord.SetRowMerge(drRow)
                dtBulk.Rows.Add(drRow)
            Next

            Using sbcCopy As New System.Data.SqlClient.SqlBulkCopy(scConnection, Data.SqlClient.SqlBulkCopyOptions.Default, stTransaction)
                sbcCopy.DestinationTableName = "#Source"
                For Each dcColumn As System.Data.DataColumn In dtBulk.Columns
                    sbcCopy.ColumnMappings.Add(New System.Data.SqlClient.SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                Next
                Await sbcCopy.WriteToServerAsync(dtBulk)
            End Using
        End Using
    End Function

    Protected Shared Async Function CreateMergeSourceTempTableAsync(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction) As System.Threading.Tasks.Task
        Dim strSql As String
        ' This must stay identical to the statement in CreateMergeSourceTempTable, because both
        ' feed the same MERGE text.
        strSql = "CREATE TABLE [#Source] ([PosTableID] UNIQUEIDENTIFIER, [Location] NVARCHAR(MAX), [Name] NVARCHAR(MAX), [Capacity] INT, [Active] BIT, [SortOrder] INT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
        Using scCommand As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function
    Protected Shared Async Function CreateDeleteSourceTempTableAsync(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction) As System.Threading.Tasks.Task
        Dim strSql As String
        ' The delete temp table again holds only the ID column.
        strSql = "CREATE TABLE [#Source] ([PosTableID] UNIQUEIDENTIFIER)"
        Using scCommand As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function
    Protected Shared Async Function DropSourceTempTableAsync(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction) As System.Threading.Tasks.Task
        Dim strSql As String
        ' This must target the same #Source that the async create methods made.
        strSql = "DROP TABLE [#Source]"
        Using scCommand As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Returns the first column of the first row, or Nothing when the query returns no rows.
    ''' </summary>
    Protected Shared Async Function LoadFromScalarAsync(ByVal scCommand As System.Data.SqlClient.SqlCommand) As System.Threading.Tasks.Task(Of Object)
        Return Await scCommand.ExecuteScalarAsync
    End Function
    ''' <summary>
    ''' otResult stays Nothing when the reader returns no row, so a missing ID yields Nothing, as in
    ''' LoadFromCommand.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandAsync(ByVal scCommand As System.Data.SqlClient.SqlCommand) As System.Threading.Tasks.Task(Of DbPcsPosTable)
        Dim otResult As DbPcsPosTable = Nothing
        Using drReader As System.Data.SqlClient.SqlDataReader = Await scCommand.ExecuteReaderAsync
            Try
                If Await drReader.ReadAsync Then
                    otResult = New DbPcsPosTable(drReader)
                End If
            Finally
                drReader.Close()
            End Try
        End Using
        Return otResult
    End Function
    ''' <summary>
    ''' Collects every row with the positional constructor. The list is empty, not Nothing, when
    ''' there are no rows.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandListAsync(ByVal scCommand As System.Data.SqlClient.SqlCommand) As System.Threading.Tasks.Task(Of System.Collections.Generic.List(Of DbPcsPosTable))
        Dim lstResult As New System.Collections.Generic.List(Of DbPcsPosTable)
        Using drReader As System.Data.SqlClient.SqlDataReader = Await scCommand.ExecuteReaderAsync
            Try
                While Await drReader.ReadAsync
                    lstResult.Add(New DbPcsPosTable(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using
        Return lstResult
    End Function

#End Region

End Class
