' Maps rows of the [GiftCard] table to objects that raise PropertyChanged and track whether they
' are new or have unsaved edits, and moves them between SQL Server and memory. Readers become
' objects either through a fixed column order or through name-matched Ordinals. Single saves
' choose INSERT or UPDATE from the two flags, and single deletes go by ID. List saves, syncs and
' deletes first bulk-copy the records into a #Source temporary table on the same connection, then
' run one MERGE or join DELETE against it and drop it. Each synchronous method has an Async twin
' with the same steps.
Imports System.Data.SqlClient

Public Class DbPcsGiftCard

    Implements ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Command timeout in seconds, set on every SqlCommand built here; the SqlBulkCopy uploads are
    ''' not given it and keep their own timeout.
    ''' </summary>
    Public Const SQLTIMEOUT As Integer = 30

    ''' <summary>
    ''' Name of the extra bit column carried in the merge DataTable and in #Source. It must stay
    ''' equal to the [__MODIFIED__] literal in the temp-table SQL, because CreateBulkMerge tests
    ''' this name to decide which matched rows get updated.
    ''' </summary>
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"
    ''' <summary>
    ''' Backing fields follow the [GiftCard] columns in the order used by the positional reader
    ''' constructor, the insert and update parameters and the merge DataTable. Nullable columns use
    ''' Nullable types so that NULL survives a round trip as Nothing.
    ''' </summary>
    Private m_intGiftCardID As Integer
    Private m_strCode As String
    Private m_dCreated As Date
    Private m_dActivated As Date?
    Private m_decInitialValue As Decimal?
    Private m_decCurrentValue As Decimal?
    Private m_blnActive As Boolean
    Private m_dExpiry As Date?

    Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Unlike the other setters, a change here raises PropertyChanged but does not set
    ''' m_blnIsDirty, so assigning an ID alone will not make Save issue an UPDATE. Save and the
    ''' merge methods write the database-generated key back through this setter.
    ''' </summary>
    Public Property GiftCardID() As Integer
        Get
            Return m_intGiftCardID
        End Get
        Set(value As Integer)

            If Not Object.Equals(m_intGiftCardID, value) Then
                m_intGiftCardID = value
                RaisePropertyChanged("GiftCardID")
            End If

        End Set
    End Property

    Public Property Code() As String
        Get
            Return m_strCode
        End Get
        Set(value As String)

            ' Object.Equals treats two Nothing values as equal and otherwise compares the boxed
            ' values, so reassigning the same value neither marks the record dirty nor raises the
            ' event.
            If Not Object.Equals(m_strCode, value) Then
                m_strCode = value
                m_blnIsDirty = True

                RaisePropertyChanged("Code")
            End If

        End Set
    End Property

    Public Property Created() As Date
        Get
            Return m_dCreated
        End Get
        Set(value As Date)

            If Not Object.Equals(m_dCreated, value) Then
                m_dCreated = value
                m_blnIsDirty = True

                RaisePropertyChanged("Created")
            End If

        End Set
    End Property

    ''' <summary>
    ''' Nothing stands for a NULL [Activated] column; the constructors and parameter setters
    ''' translate between Nothing and DBNull.
    ''' </summary>
    Public Property Activated() As Date?
        Get
            Return m_dActivated
        End Get
        Set(value As Date?)

            If Not Object.Equals(m_dActivated, value) Then
                m_dActivated = value
                m_blnIsDirty = True

                RaisePropertyChanged("Activated")
            End If

        End Set
    End Property

    ''' <summary>
    ''' Sent as SqlDbType.Decimal on single saves and staged in a DECIMAL(29,9) column for bulk
    ''' merges.
    ''' </summary>
    Public Property InitialValue() As Decimal?
        Get
            Return m_decInitialValue
        End Get
        Set(value As Decimal?)

            If Not Object.Equals(m_decInitialValue, value) Then
                m_decInitialValue = value
                m_blnIsDirty = True

                RaisePropertyChanged("InitialValue")
            End If

        End Set
    End Property

    Public Property CurrentValue() As Decimal?
        Get
            Return m_decCurrentValue
        End Get
        Set(value As Decimal?)

            If Not Object.Equals(m_decCurrentValue, value) Then
                m_decCurrentValue = value
                m_blnIsDirty = True

                RaisePropertyChanged("CurrentValue")
            End If

        End Set
    End Property

    Public Property Active() As Boolean
        Get
            Return m_blnActive
        End Get
        Set(value As Boolean)

            If Not Object.Equals(m_blnActive, value) Then
                m_blnActive = value
                m_blnIsDirty = True

                RaisePropertyChanged("Active")
            End If

        End Set
    End Property

    ''' <summary>
    ''' Both the insert/update parameter and the merge staging column use a date-only type, so any
    ''' time of day set here is not kept in the database.
    ''' </summary>
    Public Property Expiry() As Date?
        Get
            Return m_dExpiry
        End Get
        Set(value As Date?)

            If Not Object.Equals(m_dExpiry, value) Then
                m_dExpiry = value
                m_blnIsDirty = True

                RaisePropertyChanged("Expiry")
            End If

        End Set
    End Property

    ''' <summary>
    ''' A record built by hand starts as new, so its first Save inserts it whatever the dirty flag
    ''' says; the reader constructors instead leave the record existing and clean.
    ''' </summary>
    Public Sub New()

        m_blnIsNew = True

    End Sub

    ''' <summary>
    ''' Reads by position, so the reader's columns must come in the order CreateSelect lists them:
    ''' ID, Code, Created, Activated, InitialValue, CurrentValue, Active, Expiry. Only the four
    ''' nullable columns are checked with IsDBNull.
    ''' </summary>
    Protected Sub New(drReader As SqlDataReader)

        m_intGiftCardID = drReader(0)
        m_strCode = drReader(1)
        m_dCreated = drReader(2)
        ' A NULL column becomes Nothing. The CType(Nothing, Date?) branch keeps If() typed as
        ' Date?, so the result is a true Nothing rather than Date.MinValue.
        m_dActivated = If(Not drReader.IsDBNull(3), CDate(drReader(3)), CType(Nothing, Date?))
        m_decInitialValue = If(Not drReader.IsDBNull(4), CDec(drReader(4)), CType(Nothing, Decimal?))
        m_decCurrentValue = If(Not drReader.IsDBNull(5), CDec(drReader(5)), CType(Nothing, Decimal?))
        m_blnActive = drReader(6)
        m_dExpiry = If(Not drReader.IsDBNull(7), CDate(drReader(7)), CType(Nothing, Date?))

    End Sub

    ''' <summary>
    ''' Ordinal-based constructor for readers whose column set or order differs. A field whose
    ''' ordinal is -1, meaning the column is absent, keeps its default; for example, a result
    ''' without Expiry and Active columns leaves Expiry as Nothing and Active as False.
    ''' </summary>
    Public Sub New(drReader As SqlDataReader, oOrdinals As Ordinals)

        If oOrdinals.FieldGiftCardID > -1 Then
            m_intGiftCardID = drReader(oOrdinals.FieldGiftCardID)
        End If

        If oOrdinals.FieldCode > -1 Then
            m_strCode = drReader(oOrdinals.FieldCode)
        End If

        If oOrdinals.FieldCreated > -1 Then
            m_dCreated = drReader(oOrdinals.FieldCreated)
        End If

        If oOrdinals.FieldActivated > -1 Then
            m_dActivated = If(Not drReader.IsDBNull(oOrdinals.FieldActivated), CDate(drReader(oOrdinals.FieldActivated)), CType(Nothing, Date?))
        End If

        If oOrdinals.FieldInitialValue > -1 Then
            m_decInitialValue = If(Not drReader.IsDBNull(oOrdinals.FieldInitialValue), CDec(drReader(oOrdinals.FieldInitialValue)), CType(Nothing, Decimal?))
        End If

        If oOrdinals.FieldCurrentValue > -1 Then
            m_decCurrentValue = If(Not drReader.IsDBNull(oOrdinals.FieldCurrentValue), CDec(drReader(oOrdinals.FieldCurrentValue)), CType(Nothing, Decimal?))
        End If

        If oOrdinals.FieldActive > -1 Then
            m_blnActive = drReader(oOrdinals.FieldActive)
        End If

        If oOrdinals.FieldExpiry > -1 Then
            m_dExpiry = If(Not drReader.IsDBNull(oOrdinals.FieldExpiry), CDate(drReader(oOrdinals.FieldExpiry)), CType(Nothing, Date?))
        End If

    End Sub

    ''' <summary>
    ''' Raised only from setters after a backing field changes. Reader loads assign fields directly
    ''' and raise nothing, except where GiftCardID is later written back through its property.
    ''' </summary>
    Protected Sub RaisePropertyChanged(strPropertyName As String)

        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(strPropertyName))

    End Sub

    ''' <summary>
    ''' Fills parameters by index, so the order must match the Parameters.Add calls in CreateInsert.
    ''' Code comes first and there is no ID, because the database supplies it. If(x, DBNull.Value)
    ''' turns Nothing into DBNull.
    ''' </summary>
    Protected Sub SetParamsInsert(scCommand As SqlCommand)

        scCommand.Parameters(0).Value = m_strCode
        scCommand.Parameters(1).Value = m_dCreated
        scCommand.Parameters(2).Value = If(m_dActivated, DBNull.Value)
        scCommand.Parameters(3).Value = If(m_decInitialValue, DBNull.Value)
        scCommand.Parameters(4).Value = If(m_decCurrentValue, DBNull.Value)
        scCommand.Parameters(5).Value = m_blnActive
        scCommand.Parameters(6).Value = If(m_dExpiry, DBNull.Value)

    End Sub

    ''' <summary>
    ''' Index 0 is the key used in the WHERE clause; indexes 1 to 7 follow the SET order in
    ''' CreateUpdate.
    ''' </summary>
    Protected Sub SetParamsUpdate(scCommand As SqlCommand)

        scCommand.Parameters(0).Value = m_intGiftCardID
        scCommand.Parameters(1).Value = m_strCode
        scCommand.Parameters(2).Value = m_dCreated
        scCommand.Parameters(3).Value = If(m_dActivated, DBNull.Value)
        scCommand.Parameters(4).Value = If(m_decInitialValue, DBNull.Value)
        scCommand.Parameters(5).Value = If(m_decCurrentValue, DBNull.Value)
        scCommand.Parameters(6).Value = m_blnActive
        scCommand.Parameters(7).Value = If(m_dExpiry, DBNull.Value)

    End Sub

    Protected Sub SetParamsDelete(scCommand As SqlCommand)

        scCommand.Parameters(0).Value = m_intGiftCardID

    End Sub

    ''' <summary>
    ''' Writes one merge row by index in CreateBulkMergeTable's column order. Column 8 carries the
    ''' dirty flag, so the MERGE updates only records edited since load or since the last save. A
    ''' new record sends its default ID 0, which the MERGE treats as unmatched unless a row with ID
    ''' 0 exists.
    ''' </summary>
    Protected Sub SetRowMerge(drRow As DataRow)

        drRow(0) = m_intGiftCardID
        drRow(1) = m_strCode
        drRow(2) = m_dCreated
        drRow(3) = If(m_dActivated, DBNull.Value)
        drRow(4) = If(m_decInitialValue, DBNull.Value)
        drRow(5) = If(m_decCurrentValue, DBNull.Value)
        drRow(6) = m_blnActive
        drRow(7) = If(m_dExpiry, DBNull.Value)
        drRow(8) = m_blnIsDirty

    End Sub

    ''' <summary>
    ''' Only the key is needed for the join DELETE.
    ''' </summary>
    Protected Sub SetRowDelete(drRow As DataRow)

        drRow(0) = m_intGiftCardID

    End Sub

    ''' <summary>
    ''' The scalar comes back as Object and is converted to Integer on return. With no WHERE
    ''' fragments, COUNT(*) counts every row of [GiftCard].
    ''' </summary>
    Public Shared Function GetCount(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Integer

        Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)

            Return LoadFromScalar(scCommand)

        End Using

    End Function

    ''' <summary>
    ''' Loads every row, unsorted and unlimited, because CreateSelect gets no filter, sort or limit.
    ''' </summary>
    Public Shared Function LoadAll(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsGiftCard)

        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)

            Return LoadFromCommandList(scCommand)

        End Using

    End Function

    ''' <summary>
    ''' Returns Nothing when no row has the ID. The value travels as a typed Int parameter rather
    ''' than inside the SQL text.
    ''' </summary>
    Public Shared Function LoadByID(intGiftCardID As Integer, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As DbPcsGiftCard

        Using scCommand As SqlCommand = CreateSelect({"[GiftCardID] = @GiftCardID"}, {CreateParam("@GiftCardID", SqlDbType.Int, intGiftCardID)}, Nothing, scConnection, stTransaction)

            Return LoadFromCommand(scCommand)

        End Using

    End Function

    ''' <summary>
    ''' m_blnIsNew decides between INSERT and UPDATE and whether Delete does anything. m_blnIsDirty
    ''' is set by every setter except GiftCardID and also feeds the __MODIFIED__ column.
    ''' </summary>
    Private m_blnIsNew As Boolean
    Private m_blnIsDirty As Boolean

    ''' <summary>
    ''' Inserts a new record and reads its generated ID from the OUTPUT result, or updates a dirty
    ''' one; a clean existing record causes no database call. Both flags are cleared only after the
    ''' command has run, so an exception leaves the record still new or dirty for a retry.
    ''' </summary>
    Public Sub Save(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing)

        If m_blnIsNew Then

            Using scCommand = CreateInsert(scConnection, stTransaction)

                SetParamsInsert(scCommand)

                ' The Finally closes the reader even if reading fails, before the flags are
                ' cleared.
                Using drReader = scCommand.ExecuteReader

                    Try

                        ' The insert batch ends with SELECT * FROM @Output, which yields one row
                        ' holding the new key. Assigning it through the property raises
                        ' PropertyChanged for GiftCardID.
                        If drReader.Read Then
                            Me.GiftCardID = drReader(0)
                        End If

                    Finally

                        drReader.Close()

                    End Try

                End Using

                m_blnIsNew = False
                m_blnIsDirty = False

            End Using

        ElseIf m_blnIsDirty Then

            ' ExecuteNonQuery's row count is not checked, so an UPDATE that matches no row raises
            ' nothing here and the flags are still cleared.
            Using scCommand As SqlCommand = CreateUpdate(scConnection, stTransaction)
                SetParamsUpdate(scCommand)
                scCommand.ExecuteNonQuery()

                m_blnIsNew = False
                m_blnIsDirty = False
            End Using

        End If

    End Sub

    Public Sub Delete(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing)

        ' A record never inserted has no row to remove, so nothing is sent. After a delete, both
        ' flags are left as they were.
        If Not m_blnIsNew Then

            Using scCommand As SqlCommand = CreateDelete(scConnection, stTransaction)

                SetParamsDelete(scCommand)

                scCommand.ExecuteNonQuery()

            End Using

        End If

    End Sub

    ''' <summary>
    ''' Counts of output rows the MERGE reported for each action, with Total as their sum; for
    ''' example, 2 inserts, 3 updates and 1 delete give Total 6.
    ''' </summary>
    Public Structure Changes

        Public Sub New(intInserted As Integer,
                       intUpdated As Integer,
                       intDeleted As Integer)

            Me.Total = intInserted + intUpdated + intDeleted
            Me.Inserted = intInserted
            Me.Updated = intUpdated
            Me.Deleted = intDeleted

        End Sub

        Public Total As Integer
        Public Inserted As Integer
        Public Updated As Integer
        Public Deleted As Integer

    End Structure

    ''' <summary>
    ''' Sends only new or dirty records to the merge, with delete disabled, so rows absent from the
    ''' list stay in the table. The snapshot keeps list order, and that order becomes the
    ''' __RecordIndex__ used to hand generated IDs back. An empty selection still creates #Source,
    ''' uploads nothing, runs the MERGE and drops the table.
    ''' </summary>
    Public Shared Function Save(lstRecords As List(Of DbPcsGiftCard),
                                scConnection As SqlConnection,
                                Optional stTransaction As SqlTransaction = Nothing) As Changes

        Dim pSnapshot = New LinkedList(Of DbPcsGiftCard)

        For Each oRecord As DbPcsGiftCard In lstRecords

            If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then

                pSnapshot.AddLast(oRecord)

            End If

        Next

        Return BulkMerge(pSnapshot.ToArray, True, True, False, scConnection, stTransaction)

    End Function

    ''' <summary>
    ''' Makes the table match the list. Unmatched list records are inserted and matched records with
    ''' the dirty flag are updated. Because blnDelete is True and no partition fields are passed,
    ''' every table row whose ID is not in the list is deleted, so an empty list deletes all rows of
    ''' [GiftCard].
    ''' </summary>
    Public Shared Function Sync(lstRecords As List(Of DbPcsGiftCard),
                                scConnection As SqlConnection,
                                Optional stTransaction As SqlTransaction = Nothing) As Changes

        Return BulkMerge(lstRecords.ToArray, True, True, True, scConnection, stTransaction)

    End Function

    ''' <summary>
    ''' Deletes table rows whose IDs appear in the list, whether or not the records are new, and
    ''' returns the number of rows removed. The records' flags are not changed.
    ''' </summary>
    Public Shared Function Delete(lstRecords As List(Of DbPcsGiftCard),
                                  scConnection As SqlConnection,
                                  Optional stTransaction As SqlTransaction = Nothing) As Integer

        Return BulkDelete(lstRecords.ToArray, scConnection, stTransaction)

    End Function

    ''' <summary>
    ''' Creates #Source, uploads the records, runs the MERGE and reads its output, then drops
    ''' #Source. The exception is held in oError so the Finally can decide about the drop, and it is
    ''' rethrown afterwards. Flags are cleared on the records only after success.
    ''' </summary>
    Protected Shared Function BulkMerge(atRecords() As DbPcsGiftCard,
                                        blnInsert As Boolean,
                                        blnUpdate As Boolean,
                                        blnDelete As Boolean,
                                        scConnection As SqlConnection,
                                        stTransaction As SqlTransaction) As Changes

        ' oChanges is read only after the error check, so when it is returned it has always been
        ' assigned by ProcessMerge.
        Dim oChanges As Changes
        Dim oError As Exception = Nothing

        ' Called before the Try, so a failure creating the table throws straight out without
        ' attempting a drop.
        CreateMergeSourceTempTable(scConnection, stTransaction)

        Try

            UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)

            Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)

                oChanges = ProcessMerge(atRecords, scMerge, scConnection, stTransaction)

            End Using

        Catch ex As Exception

            oError = ex

        Finally

            ' Without a transaction, the table is dropped even after a failure. Inside a
            ' transaction it is dropped only on success, so after a failed call #Source can stay
            ' on the connection, and while it exists a later CREATE TABLE [#Source] there fails.
            If oError Is Nothing OrElse stTransaction Is Nothing Then

                DropSourceTempTable(scConnection, stTransaction)

            End If

        End Try

        If oError IsNot Nothing Then

            Throw oError

        End If

        ' With Sync, this clears the flags on every passed record, including matched clean ones
        ' the MERGE did not touch.
        For Each oRecord In atRecords

            oRecord.m_blnIsNew = False
            oRecord.m_blnIsDirty = False

        Next

        Return oChanges

    End Function

    ''' <summary>
    ''' Same staging pattern as BulkMerge, with a single ID column; the count comes from
    ''' ExecuteNonQuery on the join DELETE.
    ''' </summary>
    Protected Shared Function BulkDelete(atRecords() As DbPcsGiftCard,
                                         scConnection As SqlConnection,
                                         stTransaction As SqlTransaction) As Integer

        Dim oError As Exception = Nothing

        CreateDeleteSourceTempTable(scConnection, stTransaction)

        Try

            Using oTable As DataTable = CreateBulkDeleteTable()

                Dim oRow As DataRow

                For Each oRecord In atRecords

                    oRow = oTable.NewRow
                    oRecord.SetRowDelete(oRow)
                    oTable.Rows.Add(oRow)

                Next

                ' Columns are mapped by name because the DataTable and #Source are defined
                ' separately; the DataTable's own name plays no part in the copy.
                Using oBcp As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)

                    oBcp.DestinationTableName = "#Source"

                    For Each oColumn As DataColumn In oTable.Columns

                        oBcp.ColumnMappings.Add(New SqlBulkCopyColumnMapping(oColumn.ColumnName, oColumn.ColumnName))

                    Next

                    oBcp.WriteToServer(oTable)

                End Using

            End Using

            ' A Return inside the Try still runs the Finally, so #Source is dropped before the
            ' count reaches the caller.
            Using scDelete As SqlCommand = CreateBulkDelete(scConnection, stTransaction)

                Return scDelete.ExecuteNonQuery

            End Using

        Catch ex As Exception

            oError = ex

        Finally

            If oError Is Nothing OrElse stTransaction Is Nothing Then

                DropSourceTempTable(scConnection, stTransaction)

            End If

        End Try

        If oError IsNot Nothing Then

            Throw oError

        End If

    End Function

    ''' <summary>
    ''' Reads the MERGE output rows, each holding the inserted ID, the action text and the source
    ''' row index. For inserts and updates the index points back into atRecords; for example, an
    ''' output row (57, 'INSERT', 1) sets atRecords(1).GiftCardID to 57. Delete rows have no source
    ''' row, so their index is NULL and they only add to the count.
    ''' </summary>
    Protected Shared Function ProcessMerge(atRecords() As DbPcsGiftCard,
                                           scMerge As SqlCommand,
                                           scConnection As SqlConnection,
                                           stTransaction As SqlTransaction) As Changes

        Dim sInserts As Integer
        Dim sUpdates As Integer
        Dim sDeletes As Integer

        Using drReader As SqlDataReader = scMerge.ExecuteReader

            Try

                While drReader.Read

                    If Not drReader.IsDBNull(2) Then

                        ' drReader(2) is a BIGINT converted to an array index. This relies on
                        ' #Source's IDENTITY(0, 1) numbering rows in the order atRecords was
                        ' uploaded. For updates the ID written back equals the existing one, so
                        ' the setter changes nothing.
                        atRecords(drReader(2)).GiftCardID = drReader(0)

                    End If

                    ' $action text is compared in lower case, and any other value is ignored.
                    Select Case CType(drReader(1), String).ToLowerInvariant

                        Case "insert"
                            sInserts += 1

                        Case "update"
                            sUpdates += 1

                        Case "delete"
                            sDeletes += 1

                    End Select

                End While

            Finally

                drReader.Close()

            End Try

        End Using

        Return New Changes(sInserts, sUpdates, sDeletes)

    End Function

    ''' <summary>
    ''' Builds a DataTable with one row per record, in array order, and bulk copies it to #Source.
    ''' __RecordIndex__ is not in the DataTable, so the server fills it from the identity, starting
    ''' at 0.
    ''' </summary>
    Protected Shared Sub UploadMergeRecordsToTemp(atRecords() As DbPcsGiftCard,
                                                  scConnection As SqlConnection,
                                                  stTransaction As SqlTransaction)

        Using oTable As DataTable = CreateBulkMergeTable()

            Dim oRow As DataRow

            For Each oRecord As DbPcsGiftCard In atRecords

                oRow = oTable.NewRow
                oRecord.SetRowMerge(oRow)
                oTable.Rows.Add(oRow)

            Next

            Using oBcp As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)

                oBcp.DestinationTableName = "#Source"

                For Each oColumn As DataColumn In oTable.Columns

                    oBcp.ColumnMappings.Add(New SqlBulkCopyColumnMapping(oColumn.ColumnName, oColumn.ColumnName))

                Next

                oBcp.WriteToServer(oTable)

            End Using

        End Using

    End Sub

    ''' <summary>
    ''' The layout must cover every column CreateBulkMergeTable sends, plus __RecordIndex__, whose
    ''' seed of 0 lines up with zero-based array positions. Expiry is DATE, so times of day are
    ''' dropped during a bulk merge. The # prefix makes this a local temporary table seen only by
    ''' this connection, so every step must share scConnection.
    ''' </summary>
    Protected Shared Sub CreateMergeSourceTempTable(scConnection As SqlConnection,
                                                    stTransaction As SqlTransaction)

        Const SQL As String = "CREATE TABLE [#Source] (" &
                              "[GiftCardID] INT" &
                              ", [Code] VARCHAR(MAX)" &
                              ", [Created] DATETIME2(7)" &
                              ", [Activated] DATETIME2(7)" &
                              ", [InitialValue] DECIMAL(29,9)" &
                              ", [CurrentValue] DECIMAL(29,9)" &
                              ", [Active] BIT" &
                              ", [Expiry] DATE" &
                              ", [__RecordIndex__] BIGINT IDENTITY(0, 1)" &
                              ", [__MODIFIED__] BIT NOT NULL" &
                              ")"

        ' Runs on the caller's connection and transaction, so the following bulk copy and MERGE
        ' see the same temporary table.
        Using scCommand As SqlCommand = New SqlCommand(SQL, scConnection, stTransaction)

            scCommand.CommandTimeout = SQLTIMEOUT

            scCommand.ExecuteNonQuery()

        End Using

    End Sub

    ''' <summary>
    ''' Only the key column is needed for the join DELETE.
    ''' </summary>
    Protected Shared Sub CreateDeleteSourceTempTable(scConnection As SqlConnection,
                                                     stTransaction As SqlTransaction)

        Const SQL As String = "CREATE TABLE [#Source] (" &
                              "[GiftCardID] INT" &
                              ")"

        Using scCommand As SqlCommand = New SqlCommand(SQL, scConnection, stTransaction)

            scCommand.CommandTimeout = SQLTIMEOUT

            scCommand.ExecuteNonQuery()

        End Using

    End Sub

    ''' <summary>
    ''' Used by both bulk paths, including the async ones, which call this synchronous version from
    ''' their Finally blocks.
    ''' </summary>
    Protected Shared Sub DropSourceTempTable(scConnection As SqlConnection,
                                             stTransaction As SqlTransaction)

        Const SQL As String = "DROP TABLE [#Source]"

        Using scCommand As SqlCommand = New SqlCommand(SQL, scConnection, stTransaction)

            scCommand.CommandTimeout = SQLTIMEOUT

            scCommand.ExecuteNonQuery()

        End Using

    End Sub

    ''' <summary>
    ''' Column order must match the indexes 0 to 8 in SetRowMerge. Nullable fields use plain value
    ''' types, because a DataTable column holds DBNull for a missing value.
    ''' </summary>
    Protected Shared Function CreateBulkMergeTable() As DataTable

        Dim oTable As DataTable = New DataTable("GiftCard")

        oTable.Columns.Add("GiftCardID", GetType(Integer))
        oTable.Columns.Add("Code", GetType(String))
        oTable.Columns.Add("Created", GetType(Date))
        oTable.Columns.Add("Activated", GetType(Date))
        oTable.Columns.Add("InitialValue", GetType(Decimal))
        oTable.Columns.Add("CurrentValue", GetType(Decimal))
        oTable.Columns.Add("Active", GetType(Boolean))
        oTable.Columns.Add("Expiry", GetType(Date))
        oTable.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))

        Return oTable

    End Function

    Protected Shared Function CreateBulkDeleteTable() As DataTable

        Dim oTable As DataTable = New DataTable("GiftCard")

        oTable.Columns.Add("GiftCardID", GetType(Integer))

        Return oTable

    End Function

    ''' <summary>
    ''' Holds each field's column index in a reader, or -1 when the reader has no such column, so
    ''' the ordinal constructor can skip absent fields.
    ''' </summary>
    Public NotInheritable Class Ordinals

        Public FieldGiftCardID As Integer

        Public FieldCode As Integer

        Public FieldCreated As Integer

        Public FieldActivated As Integer

        Public FieldInitialValue As Integer

        Public FieldCurrentValue As Integer

        Public FieldActive As Integer

        Public FieldExpiry As Integer

        ''' <summary>
        ''' The optional prefix is prepended and names are compared in lower case; for example, the
        ''' prefix gc_ makes FieldCode the position of a column named GC_Code, gc_code or Gc_CODE.
        ''' When names repeat, IndexOf takes the first.
        ''' </summary>
        Public Sub New(drReader As SqlDataReader,
                       Optional strFieldPrefix As String = Nothing)

            Dim lstFields As List(Of String) = New List(Of String)

            For intField As Integer = 0 To drReader.FieldCount - 1

                lstFields.Add(drReader.GetName(intField).ToLower)

            Next

            Me.FieldGiftCardID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "GiftCardID").ToLower)
            Me.FieldCode = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "Code").ToLower)
            Me.FieldCreated = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "Created").ToLower)
            Me.FieldActivated = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "Activated").ToLower)
            Me.FieldInitialValue = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "InitialValue").ToLower)
            Me.FieldCurrentValue = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "CurrentValue").ToLower)
            Me.FieldActive = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "Active").ToLower)
            Me.FieldExpiry = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "Expiry").ToLower)

        End Sub

    End Class

    ''' <summary>
    ''' Bracketed column names in the same order the positional constructor expects.
    ''' </summary>
    Public Shared ReadOnly EscapedSelectFields() As String = {"[GiftCardID]", "[Code]", "[Created]", "[Activated]", "[InitialValue]", "[CurrentValue]", "[Active]", "[Expiry]"}

    ''' <summary>
    ''' Returns the first column of the first row as Object; GetCount converts it to Integer.
    ''' </summary>
    Protected Shared Function LoadFromScalar(scCommand As SqlCommand) As Object

        Return scCommand.ExecuteScalar

    End Function

    ''' <summary>
    ''' Builds an object from the first row only and returns Nothing when there is none. The Finally
    ''' closes the reader even though the Return happens inside the Try.
    ''' </summary>
    Protected Shared Function LoadFromCommand(scCommand As SqlCommand) As DbPcsGiftCard

        Using drReader As SqlDataReader = scCommand.ExecuteReader

            Try

                If drReader.Read Then

                    Return New DbPcsGiftCard(drReader)

                End If

            Finally

                drReader.Close()

            End Try

        End Using

        Return Nothing

    End Function

    ''' <summary>
    ''' Returns an empty list rather than Nothing when the query yields no rows.
    ''' </summary>
    Protected Shared Function LoadFromCommandList(scCommand As SqlCommand) As List(Of DbPcsGiftCard)

        Dim lst As List(Of DbPcsGiftCard) = New List(Of DbPcsGiftCard)

        Using drReader As SqlDataReader = scCommand.ExecuteReader

            Try

                While drReader.Read

                    lst.Add(New DbPcsGiftCard(drReader))

                End While

            Finally

                drReader.Close()

            End Try

        End Using

        Return lst

    End Function

    ''' <summary>
    ''' Wraps a typed parameter so callers can pass values into WHERE fragments without placing them
    ''' in the SQL text.
    ''' </summary>
    Protected Shared Function CreateParam(strName As String,
                                          sdtType As SqlDbType,
                                          objValue As Object) As SqlParameter

        Return New SqlParameter(strName, sdtType) With {
            .Value = objValue
        }

    End Function

    ''' <summary>
    ''' Each WHERE fragment is wrapped in parentheses and joined with AND on separate lines; for
    ''' example, {"A = 1", "B = 2"} produces WHERE (A = 1) AND (B = 2). Fragments are inserted
    ''' verbatim, so values belong in aspParams.
    ''' </summary>
    Protected Shared Function CreateCount(astrWhere() As String,
                                          aspParams() As SqlParameter,
                                          scConnection As SqlConnection,
                                          stTransaction As SqlTransaction) As SqlCommand

        Dim strSQL As String = "SELECT COUNT(*)" & vbNewLine &
                               "FROM [GiftCard]"

        If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then

            strSQL &= vbNewLine & "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")"

        End If

        Dim scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)

        scCommand.CommandTimeout = SQLTIMEOUT

        If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then

            scCommand.Parameters.AddRange(aspParams)

        End If

        Return scCommand

    End Function

    ''' <summary>
    ''' Convenience overload that passes a limit of -1, meaning no TOP clause.
    ''' </summary>
    Protected Shared Function CreateSelect(astrWhere() As String,
                                           aspParams() As SqlParameter,
                                           astrSort() As String,
                                           scConnection As SqlConnection,
                                           stTransaction As SqlTransaction) As SqlCommand

        Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)

    End Function

    Protected Shared Function CreateSelect(astrWhere() As String,
                                           aspParams() As SqlParameter,
                                           astrSort() As String,
                                           intLimit As Integer,
                                           scConnection As SqlConnection,
                                           stTransaction As SqlTransaction) As SqlCommand

        Dim strSQL As String

        ' Any negative limit omits TOP. Zero is kept and yields TOP (0), which returns no rows.
        If intLimit < 0 Then

            strSQL = "SELECT "

        Else

            strSQL = "SELECT TOP (" & intLimit & ") "

        End If

        ' This column order is what the positional constructor reads.
        strSQL &= "[GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active], [Expiry]" & vbNewLine &
                  "FROM [GiftCard]"

        If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then

            strSQL &= vbNewLine & "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")"

        End If

        ' Sort expressions are comma-joined verbatim after ORDER BY; without any, the row order is
        ' left to the server.
        If astrSort IsNot Nothing AndAlso astrSort.Length > 0 Then

            strSQL &= vbNewLine & "ORDER BY " & String.Join(", ", astrSort)

        End If

        Dim scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)

        scCommand.CommandTimeout = SQLTIMEOUT

        If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then

            scCommand.Parameters.AddRange(aspParams)

        End If

        Return scCommand

    End Function

    ''' <summary>
    ''' Uses OUTPUT INTO a table variable and a final SELECT to return the generated key as a result
    ''' set, which Save reads with ExecuteReader. Parameters are added without values, and
    ''' SetParamsInsert fills them by position.
    ''' </summary>
    Protected Shared Function CreateInsert(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand

        Const SQL As String = "DECLARE @Output TABLE([GiftCardID] INT);" & vbNewLine &
                              "INSERT INTO [GiftCard] ([Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active], [Expiry])" & vbNewLine &
                              "OUTPUT INSERTED.[GiftCardID] INTO @Output" & vbNewLine &
                              "VALUES (@Code, @Created, @Activated, @InitialValue, @CurrentValue, @Active, @Expiry);" & vbNewLine &
                              "SELECT * FROM @Output"

        Dim scCommand As SqlCommand = New SqlCommand(SQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}

        scCommand.Parameters.Add("@Code", SqlDbType.VarChar)
        scCommand.Parameters.Add("@Created", SqlDbType.DateTime2)
        scCommand.Parameters.Add("@Activated", SqlDbType.DateTime2)
        scCommand.Parameters.Add("@InitialValue", SqlDbType.Decimal)
        scCommand.Parameters.Add("@CurrentValue", SqlDbType.Decimal)
        scCommand.Parameters.Add("@Active", SqlDbType.Bit)
        scCommand.Parameters.Add("@Expiry", SqlDbType.Date)

        Return scCommand

    End Function

    ''' <summary>
    ''' The key parameter is added first because SetParamsUpdate assigns index 0 to the ID.
    ''' </summary>
    Protected Shared Function CreateUpdate(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand

        Const SQL As String = "UPDATE [GiftCard]" & vbNewLine &
                              "SET [Code] = @Code, [Created] = @Created, [Activated] = @Activated, [InitialValue] = @InitialValue, [CurrentValue] = @CurrentValue, [Active] = @Active, [Expiry] = @Expiry" & vbNewLine &
                              "WHERE ([GiftCardID] = @GiftCardID)"

        Dim scCommand As SqlCommand = New SqlCommand(SQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}

        scCommand.Parameters.Add("@GiftCardID", SqlDbType.Int)
        scCommand.Parameters.Add("@Code", SqlDbType.VarChar)
        scCommand.Parameters.Add("@Created", SqlDbType.DateTime2)
        scCommand.Parameters.Add("@Activated", SqlDbType.DateTime2)
        scCommand.Parameters.Add("@InitialValue", SqlDbType.Decimal)
        scCommand.Parameters.Add("@CurrentValue", SqlDbType.Decimal)
        scCommand.Parameters.Add("@Active", SqlDbType.Bit)
        scCommand.Parameters.Add("@Expiry", SqlDbType.Date)

        Return scCommand

    End Function

    ''' <summary>
    ''' Single parameter filled by SetParamsDelete with the record's ID.
    ''' </summary>
    Protected Shared Function CreateDelete(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand

        Const SQL As String = "DELETE FROM [GiftCard]" & vbNewLine &
                              "WHERE [GiftCardID] = @GiftCardID"

        Dim scCommand As SqlCommand = New SqlCommand(SQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}

        scCommand.Parameters.Add("@GiftCardID", SqlDbType.Int)

        Return scCommand

    End Function

    Protected Shared Function CreateBulkMerge(blnInsert As Boolean,
                                              blnUpdate As Boolean,
                                              blnDelete As Boolean,
                                              astrPartitionFields() As String,
                                              scConnection As SqlConnection,
                                              stTransaction As SqlTransaction) As SqlCommand

        Dim strSQL As String = "DECLARE @Output TABLE([GiftCardID] INT, [__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbNewLine &
                               "MERGE INTO [GiftCard] AS d" & vbNewLine &
                               "USING [#Source] AS s" & vbNewLine &
                               "ON (((d.[GiftCardID] IS NOT NULL AND s.[GiftCardID] IS NOT NULL AND d.[GiftCardID] = s.[GiftCardID]) OR (d.[GiftCardID] IS NULL AND s.[GiftCardID] IS NULL)))" & vbNewLine

        ' Optional partition fields add d.X = s.X conditions to the match; the shown callers
        ' always pass Nothing.
        If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then

            strSQL &= "AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField) "d." & EscapeSqlName(strField) & " = s." & EscapeSqlName(strField)).ToArray) & ")" & vbNewLine

        End If

        If blnInsert Then

            ' Inserts ignore the modified flag: any source row without a matching ID is inserted,
            ' including a clean record whose ID is not in the table.
            strSQL &= "WHEN NOT MATCHED BY TARGET" & vbNewLine &
                      "    THEN INSERT ([Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active], [Expiry])" & vbNewLine &
                      "    VALUES (s.[Code], s.[Created], s.[Activated], s.[InitialValue], s.[CurrentValue], s.[Active], s.[Expiry])" & vbNewLine

        End If

        If blnDelete Then

            If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then

                ' With partition fields, deletion is limited to target rows whose field equals a
                ' parameter named @ followed by the raw field name.
                strSQL &= "WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField) "d." & EscapeSqlName(strField) & " = @" & strField).ToArray) & ")" & vbNewLine

            Else

                strSQL &= "WHEN NOT MATCHED BY SOURCE" & vbNewLine

            End If

            strSQL &= "    THEN DELETE" & vbNewLine

        End If

        If blnUpdate Then

            ' Only matched rows whose staged __MODIFIED__ bit is 1 are updated; rows with 0 are
            ' left untouched and produce no output row.
            strSQL &= "WHEN MATCHED AND " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & vbNewLine &
                      "    THEN UPDATE SET " &
                         "d.[Code] = s.[Code], " &
                         "d.[Created] = s.[Created], " &
                         "d.[Activated] = s.[Activated], " &
                         "d.[InitialValue] = s.[InitialValue], " &
                         "d.[CurrentValue] = s.[CurrentValue], " &
                         "d.[Active] = s.[Active], " &
                         "d.[Expiry] = s.[Expiry]" & vbNewLine

        End If

        ' For a deleted row, INSERTED.[GiftCardID] and s.[__RecordIndex__] are NULL, so
        ' ProcessMerge skips the write-back when column 2 is NULL.
        strSQL &= "OUTPUT INSERTED.[GiftCardID], $action, s.[__RecordIndex__] INTO @Output;" & vbNewLine &
                  "SELECT * FROM @Output"

        Return New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}

    End Function

    ''' <summary>
    ''' Join delete with the same match rule as the MERGE; a #Source ID with no matching row deletes
    ''' nothing and adds nothing to the count.
    ''' </summary>
    Protected Shared Function CreateBulkDelete(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand

        Const SQL As String = "DELETE d" & vbNewLine &
                              "FROM [GiftCard] d" & vbNewLine &
                              "INNER JOIN [#Source] s ON (((d.[GiftCardID] IS NOT NULL AND s.[GiftCardID] IS NOT NULL AND d.[GiftCardID] = s.[GiftCardID]) OR (d.[GiftCardID] IS NULL AND s.[GiftCardID] IS NULL)))"

        Return New SqlCommand(SQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}

    End Function

    ''' <summary>
    ''' Brackets a name and doubles any closing bracket inside it; for example, a]b becomes [a]]b].
    ''' </summary>
    Protected Shared Function EscapeSqlName(strName As String) As String

        Return "[" & strName.Replace("]", "]]") & "]"

    End Function

    ''' <summary>
    ''' The async methods below follow the same steps and flag rules as the methods above, awaiting
    ''' each database call in place of the blocking one.
    ''' </summary>
    Public Shared Async Function GetCountAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Integer)

        Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)

            Return Await LoadFromScalarAsync(scCommand)

        End Using

    End Function

    Public Shared Async Function LoadAllAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of List(Of DbPcsGiftCard))

        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)

            Return Await LoadFromCommandListAsync(scCommand)

        End Using

    End Function

    Public Shared Async Function LoadByIDAsync(intGiftCardID As Integer, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of DbPcsGiftCard)

        Using scCommand As SqlCommand = CreateSelect({"[GiftCardID] = @GiftCardID"}, {CreateParam("@GiftCardID", SqlDbType.Int, intGiftCardID)}, Nothing, scConnection, stTransaction)

            Return Await LoadFromCommandAsync(scCommand)

        End Using

    End Function

    ''' <summary>
    ''' Same branches as Save: insert when new, update when dirty, otherwise nothing. Flags are
    ''' cleared only after the awaited command completes.
    ''' </summary>
    Public Async Function SaveAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task

        If m_blnIsNew Then

            Using scCommand = CreateInsert(scConnection, stTransaction)

                SetParamsInsert(scCommand)

                Using drReader = Await scCommand.ExecuteReaderAsync

                    Try

                        If Await drReader.ReadAsync Then
                            Me.GiftCardID = drReader(0)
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

    Public Async Function DeleteAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task

        If Not m_blnIsNew Then

            Using scCommand As SqlCommand = CreateDelete(scConnection, stTransaction)

                SetParamsDelete(scCommand)

                Await scCommand.ExecuteNonQueryAsync()

            End Using

        End If

    End Function

    ''' <summary>
    ''' Sends a snapshot of the new or dirty records, as Save does; with delete disabled, rows not
    ''' in the list are kept.
    ''' </summary>
    Public Shared Async Function SaveAsync(lstRecords As List(Of DbPcsGiftCard),
                                           scConnection As SqlConnection,
                                           Optional stTransaction As SqlTransaction = Nothing) As Task(Of Changes)

        Dim pSnapshot = New LinkedList(Of DbPcsGiftCard)

        For Each oRecord As DbPcsGiftCard In lstRecords

            If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then

                pSnapshot.AddLast(oRecord)

            End If

        Next

        Return Await BulkMergeAsync(pSnapshot.ToArray, True, True, False, scConnection, stTransaction)

    End Function

    ''' <summary>
    ''' As with Sync, an empty list deletes every row in [GiftCard].
    ''' </summary>
    Public Shared Async Function SyncAsync(lstRecords As List(Of DbPcsGiftCard),
                                           scConnection As SqlConnection,
                                           Optional stTransaction As SqlTransaction = Nothing) As Task(Of Changes)

        Return Await BulkMergeAsync(lstRecords.ToArray, True, True, True, scConnection, stTransaction)

    End Function

    Public Shared Async Function DeleteAsync(lstRecords As List(Of DbPcsGiftCard),
                                             scConnection As SqlConnection,
                                             Optional stTransaction As SqlTransaction = Nothing) As Task(Of Integer)

        Return Await BulkDeleteAsync(lstRecords.ToArray, scConnection, stTransaction)

    End Function

    ''' <summary>
    ''' Follows BulkMerge step for step. The Finally drops #Source with the blocking
    ''' DropSourceTempTable, because Visual Basic does not allow Await inside a Finally block.
    ''' </summary>
    Protected Shared Async Function BulkMergeAsync(atRecords() As DbPcsGiftCard,
                                                   blnInsert As Boolean,
                                                   blnUpdate As Boolean,
                                                   blnDelete As Boolean,
                                                   scConnection As SqlConnection,
                                                   stTransaction As SqlTransaction) As Task(Of Changes)

        Dim oError As Exception = Nothing
        Dim oChanges As Changes

        Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)

        Try

            Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)

            Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)

                oChanges = Await ProcessMergeAsync(atRecords, scMerge, scConnection, stTransaction)

            End Using

        Catch ex As Exception

            oError = ex

        Finally

            ' Same rule as the synchronous version: after a failure inside a transaction, #Source
            ' is left in place.
            If oError Is Nothing OrElse stTransaction Is Nothing Then

                DropSourceTempTable(scConnection, stTransaction)

            End If

        End Try

        If oError IsNot Nothing Then

            Throw oError

        End If

        For Each oRecord In atRecords

            oRecord.m_blnIsNew = False
            oRecord.m_blnIsDirty = False

        Next

        Return oChanges

    End Function

    ''' <summary>
    ''' Follows BulkDelete. The count comes from the awaited ExecuteNonQueryAsync, and #Source is
    ''' dropped synchronously in the Finally.
    ''' </summary>
    Protected Shared Async Function BulkDeleteAsync(atRecords() As DbPcsGiftCard,
                                                    scConnection As SqlConnection,
                                                    stTransaction As SqlTransaction) As Task(Of Integer)

        Dim oError As Exception = Nothing

        Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)

        Try

            Using oTable As DataTable = CreateBulkDeleteTable()

                Dim oRow As DataRow

                For Each oRecord In atRecords

                    oRow = oTable.NewRow
                    oRecord.SetRowDelete(oRow)
                    oTable.Rows.Add(oRow)

                Next

                Using oBcp As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)

                    oBcp.DestinationTableName = "#Source"

                    For Each oColumn As DataColumn In oTable.Columns

                        oBcp.ColumnMappings.Add(New SqlBulkCopyColumnMapping(oColumn.ColumnName, oColumn.ColumnName))

                    Next

                    Await oBcp.WriteToServerAsync(oTable)

                End Using

            End Using

            Using scDelete As SqlCommand = CreateBulkDelete(scConnection, stTransaction)

                Return Await scDelete.ExecuteNonQueryAsync

            End Using

        Catch ex As Exception

            oError = ex

        Finally

            If oError Is Nothing OrElse stTransaction Is Nothing Then

                DropSourceTempTable(scConnection, stTransaction)

            End If

        End Try

        If oError IsNot Nothing Then

            Throw oError

        End If

    End Function

    ''' <summary>
    ''' Follows ProcessMerge: output rows with a source index write the ID back into atRecords, and
    ''' each $action text adds to its count.
    ''' </summary>
    Protected Shared Async Function ProcessMergeAsync(atRecords() As DbPcsGiftCard,
                                                      scMerge As SqlCommand,
                                                      scConnection As SqlConnection,
                                                      stTransaction As SqlTransaction) As Task(Of Changes)

        Dim sInserts As Integer
        Dim sUpdates As Integer
        Dim sDeletes As Integer

        Using drReader As SqlDataReader = Await scMerge.ExecuteReaderAsync

            Try

                While Await drReader.ReadAsync

                    If Not drReader.IsDBNull(2) Then

                        atRecords(drReader(2)).GiftCardID = drReader(0)

                    End If

                    Select Case CType(drReader(1), String).ToLowerInvariant

                        Case "insert"
                            sInserts += 1

                        Case "update"
                            sUpdates += 1

                        Case "delete"
                            sDeletes += 1

                    End Select

                End While

            Finally

                drReader.Close()

            End Try

        End Using

        Return New Changes(sInserts, sUpdates, sDeletes)

    End Function

    ''' <summary>
    ''' Uploads in array order, like UploadMergeRecordsToTemp, so row positions still match the
    ''' __RecordIndex__ values.
    ''' </summary>
    Protected Shared Async Function UploadMergeRecordsToTempAsync(atRecords() As DbPcsGiftCard,
                                                                  scConnection As SqlConnection,
                                                                  stTransaction As SqlTransaction) As Task

        Using oTable As DataTable = CreateBulkMergeTable()

            Dim oRow As DataRow

            For Each oRecord As DbPcsGiftCard In atRecords

                oRow = oTable.NewRow
                oRecord.SetRowMerge(oRow)
                oTable.Rows.Add(oRow)

            Next

            Using oBcp As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)

                oBcp.DestinationTableName = "#Source"

                For Each oColumn As DataColumn In oTable.Columns

                    oBcp.ColumnMappings.Add(New SqlBulkCopyColumnMapping(oColumn.ColumnName, oColumn.ColumnName))

                Next

                Await oBcp.WriteToServerAsync(oTable)

            End Using

        End Using

    End Function

    ''' <summary>
    ''' Must keep the same layout as CreateMergeSourceTempTable, because both feed the same upload
    ''' and MERGE code.
    ''' </summary>
    Protected Shared Async Function CreateMergeSourceTempTableAsync(scConnection As SqlConnection,
                                                                    stTransaction As SqlTransaction) As Task

        Const SQL As String = "CREATE TABLE [#Source] (" &
                              "[GiftCardID] INT" &
                              ", [Code] VARCHAR(MAX)" &
                              ", [Created] DATETIME2(7)" &
                              ", [Activated] DATETIME2(7)" &
                              ", [InitialValue] DECIMAL(29,9)" &
                              ", [CurrentValue] DECIMAL(29,9)" &
                              ", [Active] BIT" &
                              ", [Expiry] DATE" &
                              ", [__RecordIndex__] BIGINT IDENTITY(0, 1)" &
                              ", [__MODIFIED__] BIT NOT NULL" &
                              ")"

        Using scCommand As SqlCommand = New SqlCommand(SQL, scConnection, stTransaction)

            scCommand.CommandTimeout = SQLTIMEOUT

            Await scCommand.ExecuteNonQueryAsync

        End Using

    End Function

    ''' <summary>
    ''' Key-only staging table for BulkDeleteAsync.
    ''' </summary>
    Protected Shared Async Function CreateDeleteSourceTempTableAsync(scConnection As SqlConnection,
                                                                     stTransaction As SqlTransaction) As Task

        Const SQL As String = "CREATE TABLE [#Source] (" &
                              "[GiftCardID] INT" &
                              ")"

        Using scCommand As SqlCommand = New SqlCommand(SQL, scConnection, stTransaction)

            scCommand.CommandTimeout = SQLTIMEOUT

            Await scCommand.ExecuteNonQueryAsync

        End Using

    End Function

    ''' <summary>
    ''' Async form of the drop; the bulk methods above call the synchronous one from their Finally
    ''' blocks.
    ''' </summary>
    Protected Shared Async Function DropSourceTempTableAsync(scConnection As SqlConnection,
                                                             stTransaction As SqlTransaction) As Task

        Const SQL As String = "DROP TABLE [#Source]"

        Using scCommand As SqlCommand = New SqlCommand(SQL, scConnection, stTransaction)

            scCommand.CommandTimeout = SQLTIMEOUT

            Await scCommand.ExecuteNonQueryAsync

        End Using

    End Function

    ''' <summary>
    ''' GetCountAsync converts the returned Object to Integer.
    ''' </summary>
    Protected Shared Async Function LoadFromScalarAsync(scCommand As SqlCommand) As Task(Of Object)

        Return Await scCommand.ExecuteScalarAsync

    End Function

    ''' <summary>
    ''' Builds an object from the first row only and returns Nothing when the query returns no row.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandAsync(scCommand As SqlCommand) As Task(Of DbPcsGiftCard)

        Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync

            Try

                If Await drReader.ReadAsync Then

                    Return New DbPcsGiftCard(drReader)

                End If

            Finally

                drReader.Close()

            End Try

        End Using

        Return Nothing

    End Function

    ''' <summary>
    ''' Returns an empty list when the query returns no rows.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandListAsync(scCommand As SqlCommand) As Task(Of List(Of DbPcsGiftCard))

        Dim lst As List(Of DbPcsGiftCard) = New List(Of DbPcsGiftCard)

        Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync

            Try

                While Await drReader.ReadAsync

                    lst.Add(New DbPcsGiftCard(drReader))

                End While

            Finally

                drReader.Close()

            End Try

        End Using

        Return lst

    End Function

End Class
