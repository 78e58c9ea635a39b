' Maps rows of the GiftCardLog table to objects and back, with single-row insert, update and
' delete, and set-based save, sync and delete that go through a #Source temp table. Each object
' carries two flags, new and dirty: the parameterless constructor marks it new, the property
' setters mark it dirty, and Save uses them to choose INSERT, UPDATE or nothing. The bulk paths
' create #Source, bulk-copy rows into it, run a MERGE or a joined DELETE against GiftCardLog and
' then drop #Source, so every step must share one open connection. Column order is fixed across
' the SELECT list, the positional reader constructor, the parameter setters and the DataTable
' builders, and each public data method has an Async twin that follows the same steps.
Imports System.Data.SqlClient

''' <summary>
''' Bindings learn of edits through INotifyPropertyChanged; the event fires only when a setter
''' receives a value that differs, by Object.Equals, from the stored one.
''' </summary>
Public Class DbPcsGiftCardLog
    Implements ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' CommandTimeout is measured in seconds, so 30 allows 30 seconds per command.
    ''' </summary>
    Public Const SQLTIMEOUT As Integer = 30

    ''' <summary>
    ''' Names the dirty-flag column in both the upload DataTable and the merge's WHEN MATCHED test;
    ''' the CREATE TABLE strings spell the same name literally, so all of these must change
    ''' together.
    ''' </summary>
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

    Public Event PropertyChanged(sender As Object, e As ComponentModel.PropertyChangedEventArgs) Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Primary key; Save, Delete and both bulk paths locate the row by this value alone.
    ''' </summary>
    Private m_gGiftCardLogID As Guid
    Private m_intGiftCardID As Integer
    Private m_dTimestampUTC As Date
    Private m_strOperation As String
    ''' <summary>
    ''' Nullable because these amounts map to NULL-able columns: Nothing is written as DBNull.Value
    ''' and a DBNull read back becomes Nothing.
    ''' </summary>
    Private m_decAmountAdded As Decimal?
    Private m_decAmountDeducted As Decimal?
    Private m_decNewBalance As Decimal
    ''' <summary>
    ''' Nothing here is written as NULL, and a NULL column is read back as Nothing.
    ''' </summary>
    Private m_strSiteName As String

    ''' <summary>
    ''' True only for objects built by the parameterless constructor, until a successful Save or
    ''' bulk merge; it decides INSERT versus UPDATE and lets Delete skip rows that were never
    ''' written.
    ''' </summary>
    Private m_blnIsNew As Boolean
    ''' <summary>
    ''' Set by the setters when a value changes and cleared after a successful save or merge; it is
    ''' also copied into the __MODIFIED__ column so the merge updates only rows where it is set.
    ''' </summary>
    Private m_blnIsDirty As Boolean

    ''' <summary>
    ''' Bracketed column names in the same order as CreateSelect's column list, the positional
    ''' reader constructor and the parameter indexes.
    ''' </summary>
    Public Shared ReadOnly EscapedSelectFields As String() = New String() {"[GiftCardLogID]", "[GiftCardID]", "[TimestampUTC]", "[Operation]", "[AmountAdded]", "[AmountDeducted]", "[NewBalance]", "[SiteName]"}


    Public Property GiftCardLogID As Guid
        Get
            Return m_gGiftCardLogID
        End Get
        Set
            ' This setter raises PropertyChanged but leaves m_blnIsDirty as it is, so changing
            ' only the key does not give Save anything to write for an existing row.
            If Not Object.Equals(m_gGiftCardLogID, Value) Then
                m_gGiftCardLogID = Value

                RaisePropertyChanged("GiftCardLogID")
            End If
        End Set
    End Property

    Public Property GiftCardID As Integer
        Get
            Return m_intGiftCardID
        End Get
        Set
            ' Object.Equals compares the boxed values, so assigning the number already stored
            ' raises nothing and leaves the dirty flag alone.
            If Not Object.Equals(m_intGiftCardID, Value) Then
                m_intGiftCardID = Value
                m_blnIsDirty = True

                RaisePropertyChanged("GiftCardID")
            End If
        End Set
    End Property

    Public Property TimestampUTC As Date
        Get
            Return m_dTimestampUTC
        End Get
        Set
            If Not Object.Equals(m_dTimestampUTC, Value) Then
                m_dTimestampUTC = Value
                m_blnIsDirty = True

                RaisePropertyChanged("TimestampUTC")
            End If
        End Set
    End Property

    Public Property Operation As String
        Get
            Return m_strOperation
        End Get
        Set
            ' String equality here is ordinal and case-sensitive, so changing "Add" to "add"
            ' counts as a change and marks the object dirty.
            If Not Object.Equals(m_strOperation, Value) Then
                m_strOperation = Value
                m_blnIsDirty = True

                RaisePropertyChanged("Operation")
            End If
        End Set
    End Property

    Public Property AmountAdded As Decimal?
        Get
            Return m_decAmountAdded
        End Get
        Set
            ' Boxed Decimal? values compare by numeric value, so setting 1.50 when 1.5 is stored
            ' is no change; Nothing equals Nothing, while Nothing versus 0 is a change.
            If Not Object.Equals(m_decAmountAdded, Value) Then
                m_decAmountAdded = Value
                m_blnIsDirty = True

                RaisePropertyChanged("AmountAdded")
            End If
        End Set
    End Property

    Public Property AmountDeducted As Decimal?
        Get
            Return m_decAmountDeducted
        End Get
        Set
            If Not Object.Equals(m_decAmountDeducted, Value) Then
                m_decAmountDeducted = Value
                m_blnIsDirty = True

                RaisePropertyChanged("AmountDeducted")
            End If
        End Set
    End Property

    Public Property NewBalance As Decimal
        Get
            Return m_decNewBalance
        End Get
        Set
            If Not Object.Equals(m_decNewBalance, Value) Then
                m_decNewBalance = Value
                m_blnIsDirty = True

                RaisePropertyChanged("NewBalance")
            End If
        End Set
    End Property

    Public Property SiteName As String
        Get
            Return m_strSiteName
        End Get
        Set
            If Not Object.Equals(m_strSiteName, Value) Then
                m_strSiteName = Value
                m_blnIsDirty = True

                RaisePropertyChanged("SiteName")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Builds an unsaved object whose key is generated on the client, so the key is known before
    ''' the INSERT runs; the new flag makes the first Save insert. Every other field keeps its type
    ''' default (0, Date's default, Nothing) until it is set.
    ''' </summary>
    Public Sub New()
        m_gGiftCardLogID = Guid.NewGuid()
        m_blnIsNew = True
    End Sub

    ''' <summary>
    ''' Reads a row by position, so the reader's columns must come in CreateSelect's order: ID, card
    ''' ID, timestamp, operation, the two amounts, balance, site. Only the two amounts and SiteName
    ''' are checked for DBNull, so a NULL in any other column fails the conversion to its field
    ''' type. The object starts neither new nor dirty.
    ''' </summary>
    Protected Sub New(drReader As SqlDataReader)
        m_gGiftCardLogID = drReader(0)
        m_intGiftCardID = drReader(1)
        m_dTimestampUTC = drReader(2)
        m_strOperation = drReader(3)
        ' For NULL the If yields an empty Decimal?; otherwise the boxed column value is converted
        ' into a filled Decimal?.
        m_decAmountAdded = If(Not drReader.IsDBNull(4), New Decimal?(drReader(4)), New Decimal?)
        m_decAmountDeducted = If(Not drReader.IsDBNull(5), New Decimal?(drReader(5)), New Decimal?)
        m_decNewBalance = drReader(6)
        ' The If yields Object, either Nothing or the column value, which is then converted to
        ' String.
        m_strSiteName = If(drReader.IsDBNull(7), Nothing, drReader(7))
    End Sub

    ''' <summary>
    ''' Reads through looked-up ordinals, so the result set may order its columns freely, add extra
    ''' columns or use a prefix; any field whose ordinal is -1 keeps its default. Both flags stay
    ''' False, so the object counts as an existing, clean row.
    ''' </summary>
    Public Sub New(drReader As SqlDataReader, oOrdinals As Ordinals)
        If oOrdinals.FieldGiftCardLogID > -1 Then
            m_gGiftCardLogID = drReader(oOrdinals.FieldGiftCardLogID)
        End If
        If oOrdinals.FieldGiftCardID > -1 Then
            m_intGiftCardID = drReader(oOrdinals.FieldGiftCardID)
        End If
        If oOrdinals.FieldTimestampUTC > -1 Then
            m_dTimestampUTC = drReader(oOrdinals.FieldTimestampUTC)
        End If
        If oOrdinals.FieldOperation > -1 Then
            m_strOperation = drReader(oOrdinals.FieldOperation)
        End If
        If oOrdinals.FieldAmountAdded > -1 Then
            m_decAmountAdded = If(Not drReader.IsDBNull(oOrdinals.FieldAmountAdded), New Decimal?(drReader(oOrdinals.FieldAmountAdded)), New Decimal?)
        End If
        If oOrdinals.FieldAmountDeducted > -1 Then
            m_decAmountDeducted = If(Not drReader.IsDBNull(oOrdinals.FieldAmountDeducted), New Decimal?(drReader(oOrdinals.FieldAmountDeducted)), New Decimal?)
        End If
        If oOrdinals.FieldNewBalance > -1 Then
            m_decNewBalance = drReader(oOrdinals.FieldNewBalance)
        End If
        If oOrdinals.FieldSiteName > -1 Then
            m_strSiteName = If(drReader.IsDBNull(oOrdinals.FieldSiteName), Nothing, drReader(oOrdinals.FieldSiteName))
        End If
    End Sub

    ''' <summary>
    ''' All setters go through this one helper; being Protected, it also lets a derived class raise
    ''' the event for its own properties.
    ''' </summary>
    Protected Sub RaisePropertyChanged(strPropertyName As String)
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(strPropertyName))
    End Sub


    ''' <summary>
    ''' Fills parameters by index and so relies on CreateInsert adding them in exactly this order;
    ''' Nothing in the amounts or SiteName becomes DBNull.Value so SQL receives NULL.
    ''' </summary>
    Protected Sub SetParamsInsert(scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_gGiftCardLogID
        scCommand.Parameters(1).Value = m_intGiftCardID
        scCommand.Parameters(2).Value = m_dTimestampUTC
        scCommand.Parameters(3).Value = m_strOperation
        ' With a Decimal branch and a DBNull branch the If operator yields Object, so Value gets
        ' either the boxed amount or DBNull.Value.
        scCommand.Parameters(4).Value = If(m_decAmountAdded.HasValue, m_decAmountAdded.GetValueOrDefault(), DBNull.Value)
        scCommand.Parameters(5).Value = If(m_decAmountDeducted.HasValue, m_decAmountDeducted.GetValueOrDefault(), DBNull.Value)
        scCommand.Parameters(6).Value = m_decNewBalance
        scCommand.Parameters(7).Value = If(m_strSiteName, DBNull.Value)
    End Sub

    ''' <summary>
    ''' Uses the same order as SetParamsInsert: index 0 feeds CreateUpdate's WHERE, and indexes 1 to
    ''' 7 feed its SET list.
    ''' </summary>
    Protected Sub SetParamsUpdate(scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_gGiftCardLogID
        scCommand.Parameters(1).Value = m_intGiftCardID
        scCommand.Parameters(2).Value = m_dTimestampUTC
        scCommand.Parameters(3).Value = m_strOperation
        scCommand.Parameters(4).Value = If(m_decAmountAdded.HasValue, m_decAmountAdded.GetValueOrDefault(), DBNull.Value)
        scCommand.Parameters(5).Value = If(m_decAmountDeducted.HasValue, m_decAmountDeducted.GetValueOrDefault(), DBNull.Value)
        scCommand.Parameters(6).Value = m_decNewBalance
        scCommand.Parameters(7).Value = If(m_strSiteName, DBNull.Value)
    End Sub

    ''' <summary>
    ''' CreateDelete declares a single parameter, the key.
    ''' </summary>
    Protected Sub SetParamsDelete(scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_gGiftCardLogID
    End Sub


    ''' <summary>
    ''' Writes one row for the merge upload; indexes 0 to 8 follow CreateBulkMergeTable's column
    ''' order, with index 8 as the __MODIFIED__ column. A new object copies its dirty flag as well,
    ''' but the merge inserts unmatched rows whatever that flag says.
    ''' </summary>
    Protected Sub SetRowMerge(drRow As DataRow)
        drRow(0) = m_gGiftCardLogID
        drRow(1) = m_intGiftCardID
        drRow(2) = m_dTimestampUTC
        drRow(3) = m_strOperation
        drRow(4) = If(m_decAmountAdded.HasValue, m_decAmountAdded.GetValueOrDefault(), DBNull.Value)
        drRow(5) = If(m_decAmountDeducted.HasValue, m_decAmountDeducted.GetValueOrDefault(), DBNull.Value)
        drRow(6) = m_decNewBalance
        drRow(7) = If(m_strSiteName, DBNull.Value)
        ' The merge updates a matched row only when this is True, so a clean record in a Sync list
        ' leaves its row untouched and yields no OUTPUT row.
        drRow(8) = m_blnIsDirty
    End Sub

    ''' <summary>
    ''' The delete upload needs only the key.
    ''' </summary>
    Protected Sub SetRowDelete(drRow As DataRow)
        drRow(0) = m_gGiftCardLogID
    End Sub


    ''' <summary>
    ''' Holds each column's index in a reader's result, or -1 when the column is absent, for the
    ''' ordinal-based constructor; build it once per reader and reuse it for every row.
    ''' </summary>
    Public NotInheritable Class Ordinals
        Public FieldGiftCardLogID As Integer
        Public FieldGiftCardID As Integer
        Public FieldTimestampUTC As Integer
        Public FieldOperation As Integer
        Public FieldAmountAdded As Integer
        Public FieldAmountDeducted As Integer
        Public FieldNewBalance As Integer
        Public FieldSiteName As Integer

        ''' <summary>
        ''' Every column name and every wanted name is lower-cased before IndexOf, so matching
        ''' ignores case; with the prefix "log_" the key is looked up as "log_giftcardlogid". If two
        ''' columns share a name, IndexOf returns the first.
        ''' </summary>
        Public Sub New(drReader As SqlDataReader, Optional strFieldPrefix As String = Nothing)
            Dim lstFields As New List(Of String)

            For intField As Integer = 0 To drReader.FieldCount - 1
                lstFields.Add(drReader.GetName(intField).ToLower)
            Next

            ' If(strFieldPrefix, String.Empty) treats a Nothing prefix as no prefix.
            FieldGiftCardLogID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "GiftCardLogID").ToLower)
            FieldGiftCardID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "GiftCardID").ToLower)
            FieldTimestampUTC = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "TimestampUTC").ToLower)
            FieldOperation = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "Operation").ToLower)
            FieldAmountAdded = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "AmountAdded").ToLower)
            FieldAmountDeducted = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "AmountDeducted").ToLower)
            FieldNewBalance = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "NewBalance").ToLower)
            FieldSiteName = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "SiteName").ToLower)
        End Sub
    End Class

    ''' <summary>
    ''' Counts returned by the bulk merge; Total is fixed at construction as the sum, so 2 inserted,
    ''' 1 updated and 0 deleted give Total 3.
    ''' </summary>
    Public Structure Changes
        Public Total As Integer
        Public Inserted As Integer
        Public Updated As Integer
        Public Deleted As Integer

        Public Sub New(intInserted As Integer, intUpdated As Integer, intDeleted As Integer)
            Total = intInserted + intUpdated + intDeleted
            Inserted = intInserted
            Updated = intUpdated
            Deleted = intDeleted
        End Sub
    End Structure


    ''' <summary>
    ''' Counts every row in the table; the Object that ExecuteScalar returns is converted to Integer
    ''' on return.
    ''' </summary>
    Public Shared Function GetCount(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Integer
        Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromScalar(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Runs an unfiltered, unsorted select; each row becomes an existing, clean object through the
    ''' positional constructor.
    ''' </summary>
    Public Shared Function LoadAll(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsGiftCardLog)
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function


    ''' <summary>
    ''' Filters on the key with a typed UniqueIdentifier parameter and returns Nothing when no row
    ''' matches.
    ''' </summary>
    Public Shared Function LoadByID(gGiftCardLogID As Guid, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As DbPcsGiftCardLog
        Using scCommand As SqlCommand = CreateSelect(New String() {"[GiftCardLogID] = @GiftCardLogID"}, New SqlParameter() {CreateParam("@GiftCardLogID", SqlDbType.UniqueIdentifier, gGiftCardLogID)}, Nothing, scConnection, stTransaction)
            Return LoadFromCommand(scCommand)
        End Using
    End Function


    ''' <summary>
    ''' New objects are inserted, existing dirty ones updated, and clean existing ones skipped with
    ''' no round trip. The flags are cleared only after ExecuteNonQuery returns, so an exception
    ''' leaves them set and a later Save repeats the same statement. The affected-row count is not
    ''' read, so an UPDATE that matches no row still clears the dirty flag.
    ''' </summary>
    Public Sub Save(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing)
        If m_blnIsNew Then
            Using scCommand As SqlCommand = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scCommand)
                scCommand.ExecuteNonQuery()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        ElseIf m_blnIsDirty Then
            Using scCommand As SqlCommand = CreateUpdate(scConnection, stTransaction)
                SetParamsUpdate(scCommand)
                scCommand.ExecuteNonQuery()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        End If
    End Sub

    ''' <summary>
    ''' An object that was never inserted has no row, so nothing is sent; the flags keep their
    ''' values after the delete.
    ''' </summary>
    Public Sub Delete(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing)
        If Not m_blnIsNew Then
            Using scCommand As SqlCommand = CreateDelete(scConnection, stTransaction)
                SetParamsDelete(scCommand)
                scCommand.ExecuteNonQuery()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Keeps only new or dirty records, then merges with insert and update but no delete, so rows
    ''' missing from the list stay in the table. An empty or all-clean list still creates, fills and
    ''' drops #Source and returns zero counts.
    ''' </summary>
    Public Shared Function Save(lstRecords As List(Of DbPcsGiftCardLog), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Changes
        Dim llDirty As New LinkedList(Of DbPcsGiftCardLog)

        ' First, see which of the objects have been modified or are new:
        For Each dbObject As DbPcsGiftCardLog In lstRecords
            If dbObject.m_blnIsNew OrElse dbObject.m_blnIsDirty Then
                llDirty.AddLast(dbObject)
            End If
        Next

        Return BulkMerge(llDirty.ToArray(), True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Merges every record with delete enabled and no partition fields, so any table row whose key
    ''' is absent from the list is deleted. Example: the table has 5 rows and the list has 3, of
    ''' which 2 match (one dirty) and 1 is new; the result is 1 insert, 1 update and 3 deletes,
    ''' Total 5. An empty list deletes every row.
    ''' </summary>
    Public Shared Function Sync(lstRecords As List(Of DbPcsGiftCardLog), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Changes
        Return BulkMerge(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Deletes by key through #Source; records that were never inserted are sent too and simply
    ''' match nothing. Returns the row count of the joined DELETE.
    ''' </summary>
    Public Shared Function Delete(lstRecords As List(Of DbPcsGiftCardLog), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Integer
        Return BulkDelete(lstRecords.ToArray(), scConnection, stTransaction)
    End Function


    ''' <summary>
    ''' Runs the merge pipeline in order: create #Source, upload, MERGE, count the OUTPUT rows, drop
    ''' #Source. #Source is a local temp table seen only by this session, which is why every step
    ''' takes the same connection and transaction.
    ''' </summary>
    Protected Shared Function BulkMerge(atRecords As DbPcsGiftCardLog(), blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As Changes
        Dim atChanges As Changes, exError As Exception = Nothing

        ' Create a temp table to upload data:
        CreateMergeSourceTempTable(scConnection, stTransaction)

        ' The CREATE TABLE runs before this Try, so if it fails there is no table to drop and its
        ' exception propagates directly.
        Try
            ' Upload the source data to the temp table:
            UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)

            ' Execute the remote merge.
            Using scCommand As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                atChanges = ProcessMerge(atRecords, scCommand, scConnection, stTransaction)
            End Using

        Catch ex As Exception
            ' The exception is held so the Finally can decide on cleanup before it is thrown again
            ' below.
            exError = ex

        Finally
            ' Drop the temp table:
            If exError Is Nothing OrElse stTransaction Is Nothing Then
                ' With no caller transaction the table is dropped even after a failure, since it
                ' would otherwise stay on the session and make the next CREATE TABLE [#Source]
                ' fail. With a transaction and a failure the drop is skipped, and rolling back
                ' that transaction also undoes the CREATE TABLE.
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try

        If exError IsNot Nothing Then
            Throw exError
        Else
            ' Mark all updated/inserted records as such now:
            For Each dbObject As DbPcsGiftCardLog In atRecords
                ' Runs only after the whole merge has succeeded and marks every record that was
                ' passed as saved, including the clean ones a Sync sent.
                dbObject.m_blnIsNew = False
                dbObject.m_blnIsDirty = False
            Next

            Return atChanges
        End If
    End Function

    ''' <summary>
    ''' Follows the same create, upload, run and drop sequence as BulkMerge, with a one-column
    ''' #Source and a joined DELETE in place of the MERGE.
    ''' </summary>
    Protected Shared Function BulkDelete(atRecords As DbPcsGiftCardLog(), scConnection As SqlConnection, stTransaction As SqlTransaction) As Integer
        Dim intDeleted As Integer, exError As Exception = Nothing

        ' Create a temp table to upload data:
        CreateDeleteSourceTempTable(scConnection, stTransaction)

        Try
            ' Upload the source data to the temp table:
            Using dtDelete As DataTable = CreateBulkDeleteTable()
                Dim drRow As DataRow

                For Each dbObject As DbPcsGiftCardLog In atRecords
                    drRow = dtDelete.NewRow()
                    dbObject.SetRowDelete(drRow)
                    dtDelete.Rows.Add(drRow)
                Next

                ' Passing stTransaction enlists the copy in the caller's transaction, so the
                ' uploaded rows are visible to the DELETE that follows within it.
                Using bcCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    bcCopy.DestinationTableName = "#Source"

                    ' Columns are mapped by name, so the DataTable's column names must equal those
                    ' of #Source.
                    For Each drColumn As DataColumn In dtDelete.Columns
                        bcCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(drColumn.ColumnName, drColumn.ColumnName))
                    Next

                    bcCopy.WriteToServer(dtDelete)
                End Using
            End Using

            ' Execute the remote delete:
            Using scCommand As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                ' ExecuteNonQuery returns the number of GiftCardLog rows removed; duplicate keys
                ' in the list join to the same row, which is deleted and counted once.
                intDeleted = scCommand.ExecuteNonQuery()
            End Using

        Catch ex As Exception
            exError = ex

        Finally
            ' Drop the temp table:
            If exError Is Nothing OrElse stTransaction Is Nothing Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try

        If exError IsNot Nothing Then
            Throw exError
        Else
            Return intDeleted
        End If
    End Function


    Protected Shared Function ProcessMerge(atRecords As DbPcsGiftCardLog(), scMerge As SqlCommand, scConnection As SqlConnection, stTransaction As SqlTransaction) As Changes
        Dim intInserted As Integer, intUpdated As Integer, intDeleted As Integer

        Using drReader As SqlDataReader = scMerge.ExecuteReader()
            Try
                While drReader.Read()
                    Select Case CStr(drReader(0)).ToLowerInvariant
                        Case "insert"
                            intInserted += 1

                        Case "update"
                            intUpdated += 1

                        Case "delete"
                            intDeleted += 1
                    End Select
                End While
            Finally
                ' Closing in Finally frees the connection even if reading throws, because the
                ' connection cannot run the next command, such as the drop, while this reader is
                ' open.
                drReader.Close()
            End Try
        End Using

        Return New Changes(intInserted, intUpdated, intDeleted)
    End Function

    ''' <summary>
    ''' Builds a DataTable with one row per record and bulk-copies it into #Source. The DataTable
    ''' has no __RecordIndex__ column, so that identity column numbers the rows from 0 as they
    ''' arrive.
    ''' </summary>
    Protected Shared Sub UploadMergeRecordsToTemp(atRecords As DbPcsGiftCardLog(), scConnection As SqlConnection, stTransaction As SqlTransaction)
        Using dtMerge As DataTable = CreateBulkMergeTable()
            Dim drRow As DataRow

            For Each dbObject As DbPcsGiftCardLog In atRecords
                drRow = dtMerge.NewRow()
                dbObject.SetRowMerge(drRow)
                dtMerge.Rows.Add(drRow)
            Next

            Using bcCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                bcCopy.DestinationTableName = "#Source"

                For Each drColumn As DataColumn In dtMerge.Columns
                    bcCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(drColumn.ColumnName, drColumn.ColumnName))
                Next

                bcCopy.WriteToServer(dtMerge)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Columns mirror GiftCardLog plus two helpers: __RecordIndex__, an identity the merge OUTPUT
    ''' returns for each action, and __MODIFIED__, the NOT NULL dirty flag that every uploaded row
    ''' must supply.
    ''' </summary>
    Protected Shared Sub CreateMergeSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
        Dim strQuery As String = "CREATE TABLE [#Source] ([GiftCardLogID] UNIQUEIDENTIFIER, [GiftCardID] INT, [TimestampUTC] DATETIME2(7), [Operation] VARCHAR(MAX), [AmountAdded] DECIMAL(29,9), [AmountDeducted] DECIMAL(29,9), [NewBalance] DECIMAL(29,9), [SiteName] NVARCHAR(MAX), [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"

        Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' The joined DELETE needs only the key column.
    ''' </summary>
    Protected Shared Sub CreateDeleteSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
        Dim strQuery As String = "CREATE TABLE [#Source] ([GiftCardLogID] UNIQUEIDENTIFIER)"

        Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Both bulk paths name their table #Source and drop it through this method, so a connection
    ''' can hold only one such operation at a time.
    ''' </summary>
    Protected Shared Sub DropSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
        Dim strQuery As String = "DROP TABLE [#Source]"

        Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Column names and order match #Source and SetRowMerge's indexes; the amounts use plain
    ''' Decimal columns because a DataRow stores NULL as DBNull.Value.
    ''' </summary>
    Protected Shared Function CreateBulkMergeTable() As DataTable
        Dim dtRecords As New DataTable("GiftCardLog")

        With dtRecords.Columns
            .Add("GiftCardLogID", GetType(Guid))
            .Add("GiftCardID", GetType(Integer))
            .Add("TimestampUTC", GetType(Date))
            .Add("Operation", GetType(String))
            .Add("AmountAdded", GetType(Decimal))
            .Add("AmountDeducted", GetType(Decimal))
            .Add("NewBalance", GetType(Decimal))
            .Add("SiteName", GetType(String))
            .Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        End With

        Return dtRecords
    End Function

    ''' <summary>
    ''' A single key column, matching CreateDeleteSourceTempTable and SetRowDelete.
    ''' </summary>
    Protected Shared Function CreateBulkDeleteTable() As DataTable
        Dim dtRecords As New DataTable("GiftCardLog")

        With dtRecords.Columns
            .Add("GiftCardLogID", GetType(Guid))
        End With

        Return dtRecords
    End Function


    ''' <summary>
    ''' Returns the first column of the first row, or Nothing when the result has no rows.
    ''' </summary>
    Protected Shared Function LoadFromScalar(scCommand As SqlCommand) As Object
        Return scCommand.ExecuteScalar()
    End Function

    ''' <summary>
    ''' Only the first row is read, so any further rows are discarded when the reader closes.
    ''' </summary>
    Protected Shared Function LoadFromCommand(scCommand As SqlCommand) As DbPcsGiftCardLog
        Using drReader As SqlDataReader = scCommand.ExecuteReader
            Try
                If drReader.Read() Then
                    Return New DbPcsGiftCardLog(drReader)
                Else
                    Return Nothing
                End If
            Finally
                drReader.Close()
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Each row read becomes a clean, existing object; an empty result gives an empty list, not
    ''' Nothing.
    ''' </summary>
    Protected Shared Function LoadFromCommandList(scCommand As SqlCommand) As List(Of DbPcsGiftCardLog)
        Dim lstRecords As New List(Of DbPcsGiftCardLog)

        Using drReader As SqlDataReader = scCommand.ExecuteReader
            Try
                While drReader.Read()
                    lstRecords.Add(New DbPcsGiftCardLog(drReader))
                End While

            Finally
                drReader.Close()
            End Try
        End Using

        Return lstRecords
    End Function


    ''' <summary>
    ''' Sets the SQL type explicitly instead of leaving it to be inferred from the .NET value.
    ''' </summary>
    Protected Shared Function CreateParam(strName As String, sdtType As SqlDbType, objValue As Object) As SqlParameter
        Return New SqlParameter(strName, sdtType) With {.Value = objValue}
    End Function

    Protected Shared Function CreateCount(astrWhere As String(), aspParams As SqlParameter(), scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strQuery As String

        strQuery = "SELECT COUNT(*)" & vbNewLine &
                   "FROM [GiftCardLog]"

        If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then
            strQuery &= vbNewLine & "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")"
        End If

        Dim scCommand As New SqlCommand(strQuery, scConnection, stTransaction)

        scCommand.CommandTimeout = SQLTIMEOUT

        If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then
            scCommand.Parameters.AddRange(aspParams)
        End If

        Return scCommand
    End Function

    Protected Shared Function CreateSelect(astrWhere As String(), aspParams As SqlParameter(), astrSort As String(), scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' intLimit adds TOP, and the SELECT list order here is the order the positional constructor
    ''' relies on.
    ''' </summary>
    Protected Shared Function CreateSelect(astrWhere As String(), aspParams As SqlParameter(), astrSort As String(), intLimit As Integer, scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strQuery As String

        If intLimit < 0 Then
            strQuery = "SELECT "
        Else
            ' A limit of 0 is valid and gives TOP (0), which returns no rows; only a negative
            ' value means no limit.
            strQuery = "SELECT TOP (" & intLimit & ") "
        End If

        strQuery &= "[GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName]" & vbNewLine &
                    "FROM [GiftCardLog]"

        If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then
            strQuery &= vbNewLine & "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")"
        End If

        ' Sort fragments are joined with commas exactly as given, so each may carry its own ASC or
        ' DESC.
        If astrSort IsNot Nothing AndAlso astrSort.Length > 0 Then
            strQuery &= vbNewLine & "ORDER BY " & String.Join(", ", astrSort)
        End If

        Dim scCommand As New SqlCommand(strQuery, scConnection, stTransaction)

        scCommand.CommandTimeout = SQLTIMEOUT

        If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then
            scCommand.Parameters.AddRange(aspParams)
        End If

        Return scCommand
    End Function

    ''' <summary>
    ''' Parameters are added in column order with no sizes, and SetParamsInsert fills them by that
    ''' same index.
    ''' </summary>
    Protected Shared Function CreateInsert(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strQuery As String = "INSERT INTO [GiftCardLog] (" &
                                 "[GiftCardLogID], " &
                                 "[GiftCardID], " &
                                 "[TimestampUTC], " &
                                 "[Operation], " &
                                 "[AmountAdded], " &
                                 "[AmountDeducted], " &
                                 "[NewBalance], " &
                                 "[SiteName]" &
                                 ")" & vbNewLine &
                                 "VALUES (" &
                                 "@GiftCardLogID, " &
                                 "@GiftCardID, " &
                                 "@TimestampUTC, " &
                                 "@Operation, " &
                                 "@AmountAdded, " &
                                 "@AmountDeducted, " &
                                 "@NewBalance, " &
                                 "@SiteName" &
                                 ")"

        Dim scCommand As New SqlCommand(strQuery, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }

        scCommand.Parameters.Add("@GiftCardLogID", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@GiftCardID", SqlDbType.Int)
        ' DateTime2 carries the .NET Date value without the rounding of the older DATETIME type.
        scCommand.Parameters.Add("@TimestampUTC", SqlDbType.DateTime2)
        scCommand.Parameters.Add("@Operation", SqlDbType.VarChar)
        scCommand.Parameters.Add("@AmountAdded", SqlDbType.Decimal)
        scCommand.Parameters.Add("@AmountDeducted", SqlDbType.Decimal)
        scCommand.Parameters.Add("@NewBalance", SqlDbType.Decimal)
        scCommand.Parameters.Add("@SiteName", SqlDbType.NVarChar)

        Return scCommand
    End Function

    ''' <summary>
    ''' The key is added first even though it appears last in the SQL; SQL binds parameters by name,
    ''' so only the collection index used by SetParamsUpdate matters here.
    ''' </summary>
    Protected Shared Function CreateUpdate(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strQuery As String = "UPDATE [GiftCardLog]" & vbNewLine &
                                 "SET " &
                                 "[GiftCardID] = @GiftCardID, " &
                                 "[TimestampUTC] = @TimestampUTC, " &
                                 "[Operation] = @Operation, " &
                                 "[AmountAdded] = @AmountAdded, " &
                                 "[AmountDeducted] = @AmountDeducted, " &
                                 "[NewBalance] = @NewBalance, " &
                                 "[SiteName] = @SiteName" & vbNewLine &
                                 "WHERE " &
                                 "([GiftCardLogID] = @GiftCardLogID)"

        Dim scCommand As New SqlCommand(strQuery, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }

        scCommand.Parameters.Add("@GiftCardLogID", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@GiftCardID", SqlDbType.Int)
        scCommand.Parameters.Add("@TimestampUTC", SqlDbType.DateTime2)
        scCommand.Parameters.Add("@Operation", SqlDbType.VarChar)
        scCommand.Parameters.Add("@AmountAdded", SqlDbType.Decimal)
        scCommand.Parameters.Add("@AmountDeducted", SqlDbType.Decimal)
        scCommand.Parameters.Add("@NewBalance", SqlDbType.Decimal)
        scCommand.Parameters.Add("@SiteName", SqlDbType.NVarChar)

        Return scCommand
    End Function

    ''' <summary>
    ''' One statement per row, keyed on GiftCardLogID alone.
    ''' </summary>
    Protected Shared Function CreateDelete(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strQuery As String = "DELETE FROM [GiftCardLog]" & vbNewLine &
                                 "WHERE " &
                                 "[GiftCardLogID] = @GiftCardLogID"

        Dim scCommand As New SqlCommand(strQuery, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }

        scCommand.Parameters.Add("@GiftCardLogID", SqlDbType.UniqueIdentifier)

        Return scCommand
    End Function

    ''' <summary>
    ''' Builds the MERGE text from the flags; its ON clause also counts two NULL keys as a match,
    ''' which a plain = comparison would not.
    ''' </summary>
    Protected Shared Function CreateBulkMerge(blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, astrPartitionFields As String(), scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        ' NOTE: The OUTPUT clause of the Merge query handles non-modified records by generating none at all.

        ' Construct our command text, starting with the basics:
        Dim strQuery As String = "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbNewLine &
                                 "MERGE INTO [GiftCardLog] AS d" & vbNewLine &
                                 "USING [#Source] AS s" & vbNewLine &
                                 "ON (((d.[GiftCardLogID] IS NOT NULL AND s.[GiftCardLogID] IS NOT NULL AND d.[GiftCardLogID] = s.[GiftCardLogID]) OR (d.[GiftCardLogID] IS NULL AND s.[GiftCardLogID] IS NULL)))" & vbNewLine

        ' Each partition field narrows the match with d.field = s.field, and EscapeSqlName
        ' brackets both names.
        If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
            strQuery &= "AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField) "d." & EscapeSqlName(strField) & " = s." & EscapeSqlName(strField)).ToArray()) & ")" & vbNewLine
        End If

        ' Source rows with no matching target row are inserted, whatever their __MODIFIED__ value.
        If blnInsert Then
            strQuery &= "WHEN NOT MATCHED BY TARGET" & vbNewLine
            strQuery &= "    THEN INSERT ([GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName])" & vbNewLine
            strQuery &= "    VALUES (s.[GiftCardLogID], s.[GiftCardID], s.[TimestampUTC], s.[Operation], s.[AmountAdded], s.[AmountDeducted], s.[NewBalance], s.[SiteName])" & vbNewLine
        End If

        If blnDelete Then
            If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
                ' The delete is limited to rows whose partition fields equal parameters named @
                ' plus the raw field name; this method adds no parameters, so the caller must add
                ' them to the returned command.
                strQuery &= "WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField) "d." & EscapeSqlName(strField) & " = @" & strField).ToArray()) & ")" & vbNewLine
            Else
                ' Without partition fields every target row missing from #Source is deleted, which
                ' is what makes Sync a full-table replace.
                strQuery &= "WHEN NOT MATCHED BY SOURCE" & vbNewLine
            End If

            strQuery &= "    THEN DELETE" & vbNewLine
        End If

        If blnUpdate Then
            ' Matched rows are updated only when the uploaded dirty flag is 1, so clean records
            ' produce no UPDATE.
            strQuery &= "WHEN MATCHED AND " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & vbNewLine
            strQuery &= "    THEN UPDATE SET d.[GiftCardID] = s.[GiftCardID], d.[TimestampUTC] = s.[TimestampUTC], d.[Operation] = s.[Operation], d.[AmountAdded] = s.[AmountAdded], d.[AmountDeducted] = s.[AmountDeducted], d.[NewBalance] = s.[NewBalance], d.[SiteName] = s.[SiteName]" & vbNewLine
        End If

        ' $action and the source row index go into @Output, where deleted target rows have no
        ' source row and get a NULL index. The final SELECT returns @Output as the command's
        ' result set, one row per affected row, and ProcessMerge counts those rows.
        strQuery &= "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbNewLine
        strQuery &= "SELECT * FROM @Output"

        Dim scCommand As New SqlCommand(strQuery, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }

        Return scCommand
    End Function

    ''' <summary>
    ''' Deletes every GiftCardLog row that joins to a key in #Source, using the same NULL-aware
    ''' match as the MERGE.
    ''' </summary>
    Protected Shared Function CreateBulkDelete(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strQuery As String = "DELETE d" & vbNewLine &
                                 "FROM [GiftCardLog] d" & vbNewLine &
                                 "INNER JOIN [#Source] s ON (((d.[GiftCardLogID] IS NOT NULL AND s.[GiftCardLogID] IS NOT NULL AND d.[GiftCardLogID] = s.[GiftCardLogID]) OR (d.[GiftCardLogID] IS NULL AND s.[GiftCardLogID] IS NULL)))"

        Dim scCommand As New SqlCommand(strQuery, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }

        Return scCommand
    End Function

    ''' <summary>
    ''' Doubling each ] keeps the name inside one bracketed identifier, so a]b becomes [a]]b].
    ''' </summary>
    Protected Shared Function EscapeSqlName(strName As String) As String
        Return "[" & strName.Replace("]", "]]") & "]"
    End Function


    ''' <summary>
    ''' Awaitable form of GetCount; the scalar Object is converted to Integer when the task
    ''' completes.
    ''' </summary>
    Public Shared Async Function GetCountAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return Await LoadFromScalarAsync(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Awaitable form of LoadAll, producing clean, existing objects.
    ''' </summary>
    Public Shared Async Function LoadAllAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of List(Of DbPcsGiftCardLog))
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return Await LoadFromCommandListAsync(scCommand)
        End Using
    End Function


    ''' <summary>
    ''' Awaitable form of LoadByID; the result is Nothing when no row matches.
    ''' </summary>
    Public Shared Async Function LoadByIDAsync(gGiftCardLogID As Guid, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of DbPcsGiftCardLog)
        Using scCommand As SqlCommand = CreateSelect(New String() {"[GiftCardLogID] = @GiftCardLogID"}, New SqlParameter() {CreateParam("@GiftCardLogID", SqlDbType.UniqueIdentifier, gGiftCardLogID)}, Nothing, scConnection, stTransaction)
            Return Await LoadFromCommandAsync(scCommand)
        End Using
    End Function


    ''' <summary>
    ''' Same decision as Save: INSERT when new, UPDATE when dirty, nothing otherwise, with the flags
    ''' cleared only after the awaited command completes.
    ''' </summary>
    Public Async Function SaveAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task
        If m_blnIsNew Then
            Using scCommand As SqlCommand = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scCommand)
                Await scCommand.ExecuteNonQueryAsync()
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

    ''' <summary>
    ''' Sends nothing for an object that was never inserted and leaves the flags as they were.
    ''' </summary>
    Public Async Function DeleteAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task
        If Not m_blnIsNew Then
            Using scCommand As SqlCommand = CreateDelete(scConnection, stTransaction)
                SetParamsDelete(scCommand)
                Await scCommand.ExecuteNonQueryAsync()
            End Using
        End If
    End Function

    ''' <summary>
    ''' Sends only new or dirty records, and with delete disabled the rows absent from the list
    ''' remain.
    ''' </summary>
    Public Shared Async Function SaveAsync(lstRecords As List(Of DbPcsGiftCardLog), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
        Dim llDirty As New LinkedList(Of DbPcsGiftCardLog)

        ' First, see which of the objects have been modified or are new:
        For Each dbObject As DbPcsGiftCardLog In lstRecords
            If dbObject.m_blnIsNew OrElse dbObject.m_blnIsDirty Then
                llDirty.AddLast(dbObject)
            End If
        Next

        Return Await BulkMergeAsync(llDirty.ToArray(), True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Merges the full list with delete enabled, so table rows whose keys are not in the list are
    ''' removed.
    ''' </summary>
    Public Shared Async Function SyncAsync(lstRecords As List(Of DbPcsGiftCardLog), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
        Return Await BulkMergeAsync(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
    End Function

    Public Shared Async Function DeleteAsync(lstRecords As List(Of DbPcsGiftCardLog), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        Return Await BulkDeleteAsync(lstRecords.ToArray(), scConnection, stTransaction)
    End Function


    ''' <summary>
    ''' Same steps as BulkMerge with awaited I/O; the drop in Finally calls the synchronous
    ''' DropSourceTempTable, since Visual Basic does not allow Await inside a Finally block.
    ''' </summary>
    Protected Shared Async Function BulkMergeAsync(atRecords As DbPcsGiftCardLog(), blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As Task(Of Changes)
        Dim atChanges As Changes, exError As Exception = Nothing

        ' Create a temp table to upload data:
        Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)

        Try
            ' Upload the source data to the temp table:
            Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)

            ' Execute the remote merge.
            Using scCommand As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                atChanges = Await ProcessMergeAsync(atRecords, scCommand, scConnection, stTransaction)
            End Using

        Catch ex As Exception
            exError = ex

        Finally
            ' Drop the temp table:
            If exError Is Nothing OrElse stTransaction Is Nothing Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try

        If exError IsNot Nothing Then
            Throw exError
        Else
            ' Mark all updated/inserted records as such now:
            For Each dbObject As DbPcsGiftCardLog In atRecords
                dbObject.m_blnIsNew = False
                dbObject.m_blnIsDirty = False
            Next

            Return atChanges
        End If
    End Function

    ''' <summary>
    ''' Same steps as BulkDelete with awaited upload and DELETE; cleanup follows the same rule,
    ''' dropping #Source unless a caller transaction is present and an error occurred.
    ''' </summary>
    Protected Shared Async Function BulkDeleteAsync(atRecords As DbPcsGiftCardLog(), scConnection As SqlConnection, stTransaction As SqlTransaction) As Task(Of Integer)
        Dim intDeleted As Integer, exError As Exception = Nothing

        ' Create a temp table to upload data:
        Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)

        Try
            ' Upload the source data to the temp table:
            Using dtDelete As DataTable = CreateBulkDeleteTable()
                Dim drRow As DataRow

                For Each dbObject As DbPcsGiftCardLog In atRecords
                    drRow = dtDelete.NewRow()
                    dbObject.SetRowDelete(drRow)
                    dtDelete.Rows.Add(drRow)
                Next

                Using bcCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    bcCopy.DestinationTableName = "#Source"

                    For Each drColumn As DataColumn In dtDelete.Columns
                        bcCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(drColumn.ColumnName, drColumn.ColumnName))
                    Next

                    Await bcCopy.WriteToServerAsync(dtDelete)
                End Using
            End Using

            ' Execute the remote delete:
            Using scCommand As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                intDeleted = Await scCommand.ExecuteNonQueryAsync()
            End Using

        Catch ex As Exception
            exError = ex

        Finally
            ' Drop the temp table:
            If exError Is Nothing OrElse stTransaction Is Nothing Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try

        If exError IsNot Nothing Then
            Throw exError
        Else
            Return intDeleted
        End If
    End Function


    Protected Shared Async Function ProcessMergeAsync(atRecords As DbPcsGiftCardLog(), scMerge As SqlCommand, scConnection As SqlConnection, stTransaction As SqlTransaction) As Task(Of Changes)
        Dim intInserted As Integer, intUpdated As Integer, intDeleted As Integer

        Using drReader As SqlDataReader = Await scMerge.ExecuteReaderAsync()
            Try
                While Await drReader.ReadAsync()
                    Select Case CStr(drReader(0)).ToLowerInvariant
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
    ''' Awaitable form of UploadMergeRecordsToTemp; the rows are still built in memory first, and
    ''' only the bulk copy is awaited.
    ''' </summary>
    Protected Shared Async Function UploadMergeRecordsToTempAsync(atRecords As DbPcsGiftCardLog(), scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
        Using dtMerge As DataTable = CreateBulkMergeTable()
            Dim drRow As DataRow

            For Each dbObject As DbPcsGiftCardLog In atRecords
                drRow = dtMerge.NewRow()
                dbObject.SetRowMerge(drRow)
                dtMerge.Rows.Add(drRow)
            Next

            Using bcCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                bcCopy.DestinationTableName = "#Source"

                For Each drColumn As DataColumn In dtMerge.Columns
                    bcCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(drColumn.ColumnName, drColumn.ColumnName))
                Next

                Await bcCopy.WriteToServerAsync(dtMerge)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Runs the same CREATE TABLE as CreateMergeSourceTempTable, so the two strings must stay
    ''' identical.
    ''' </summary>
    Protected Shared Async Function CreateMergeSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
        Dim strQuery As String = "CREATE TABLE [#Source] ([GiftCardLogID] UNIQUEIDENTIFIER, [GiftCardID] INT, [TimestampUTC] DATETIME2(7), [Operation] VARCHAR(MAX), [AmountAdded] DECIMAL(29,9), [AmountDeducted] DECIMAL(29,9), [NewBalance] DECIMAL(29,9), [SiteName] NVARCHAR(MAX), [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"

        Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Awaitable form of CreateDeleteSourceTempTable, creating the single key column.
    ''' </summary>
    Protected Shared Async Function CreateDeleteSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
        Dim strQuery As String = "CREATE TABLE [#Source] ([GiftCardLogID] UNIQUEIDENTIFIER)"

        Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Awaitable form of DropSourceTempTable, running the same statement.
    ''' </summary>
    Protected Shared Async Function DropSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
        Dim strQuery As String = "DROP TABLE [#Source]"

        Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function


    ''' <summary>
    ''' The task's result is the first column of the first row, or Nothing when there are no rows.
    ''' </summary>
    Protected Shared Async Function LoadFromScalarAsync(scCommand As SqlCommand) As Task(Of Object)
        Return Await scCommand.ExecuteScalarAsync()
    End Function

    ''' <summary>
    ''' The result is kept in a local and returned after the reader closes; it stays Nothing when no
    ''' row is read, and only the first row is used.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandAsync(scCommand As SqlCommand) As Task(Of DbPcsGiftCardLog)
        Dim dbGiftCardLog As DbPcsGiftCardLog = Nothing

        Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync
            Try
                If Await drReader.ReadAsync() Then
                    dbGiftCardLog = New DbPcsGiftCardLog(drReader)
                End If

            Finally
                drReader.Close()
            End Try
        End Using

        Return dbGiftCardLog
    End Function

    ''' <summary>
    ''' Builds one clean object per row as each awaited read completes; an empty result gives an
    ''' empty list.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandListAsync(scCommand As SqlCommand) As Task(Of List(Of DbPcsGiftCardLog))
        Dim lstRecords As New List(Of DbPcsGiftCardLog)

        Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync
            Try
                While Await drReader.ReadAsync()
                    lstRecords.Add(New DbPcsGiftCardLog(drReader))
                End While

            Finally
                drReader.Close()
            End Try
        End Using

        Return lstRecords
    End Function

End Class
