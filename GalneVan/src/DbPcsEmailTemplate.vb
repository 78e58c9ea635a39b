' Maps rows of the SQL Server table EmailTemplates to objects, one per row, and writes changes
' back one record at a time or in bulk. Single-record calls build a parameterised INSERT, UPDATE,
' DELETE or SELECT, fill its parameters by position from the private fields, and use the new and
' dirty flags to choose between an insert, an update or no call at all. Bulk calls create a
' #Source temp table on the caller's connection, bulk copy the records into it, run a MERGE or a
' joined DELETE against EmailTemplates, count the MERGE output, and then drop #Source. #Source has
' a fixed name, so bulk calls sharing one connection have to run one after another. Most public
' methods have an async twin that follows the same steps.
Imports System.ComponentModel
Imports System.Xml.Serialization
#Region "EmailTemplates"

'===========================================================================
' This class is responsible for managing data in the EmailTemplates table.
'===========================================================================
Public Class DbPcsEmailTemplate : Implements INotifyPropertyChanged

#Region "Constants"
    ''' <summary>
    ''' CommandTimeout is in seconds, so 30 means 30 s per command.
    ''' </summary>
    Public Const SQLTIMEOUT As Integer = 30
    ''' <summary>
    ''' Names the column that carries each record's dirty flag, both in the bulk-merge DataTable and
    ''' in #Source. The MERGE updates a matched row only where this column is 1. The temp-table DDL
    ''' spells the same name as a literal, so a rename must change both places.
    ''' </summary>
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"
#End Region 'Constants

#Region "Fields"
    ''' <summary>
    ''' Key used by every WHERE clause, MERGE match and joined DELETE in this class. The
    ''' parameterless constructor fills it with a fresh Guid, and the reader constructors copy it
    ''' from the row.
    ''' </summary>
    Private m_gEmailTemplateID As Guid
    Private m_strEmailTemplateName As String
    Private m_strEmailTemplateXslt As String
    Private m_blnEmailTemplateActive As Boolean
    ''' <summary>
    ''' True for objects made by the parameterless constructor until a save succeeds. Save and
    ''' SaveAsync use it to choose INSERT over UPDATE, and Delete sends nothing while it is set.
    ''' </summary>
    Private m_blnIsNew As Boolean
    ''' <summary>
    ''' Set by the name, XSLT and active setters but never by the ID setter. It is cleared after a
    ''' successful save or bulk merge, and it is copied into the __MODIFIED__ column so the MERGE
    ''' knows which matched rows to update.
    ''' </summary>
    Private m_blnIsDirty As Boolean

    ''' <summary>
    ''' Bracketed column names in the same order as the SELECT list that CreateSelect writes, so a
    ''' position here matches the reader position the full constructor reads.
    ''' </summary>
    Public Shared ReadOnly EscapedSelectFields As String() = {"[EmailTemplateID]", "[EmailTemplateName]", "[EmailTemplateXslt]", "[EmailTemplateActive]"}
#End Region 'Fields

#Region "Ordinals Class"
    'Helper class which will hold the column ordinals.
    Public NotInheritable Class Ordinals
        ''' <summary>
        ''' Each field holds the reader position of its column, or -1 when the reader has no column
        ''' with that name, because List.IndexOf returns -1 when nothing matches.
        ''' </summary>
        Public FieldEmailTemplateID As Integer
        Public FieldEmailTemplateName As Integer
        Public FieldEmailTemplateXslt As Integer
        Public FieldEmailTemplateActive As Integer

        ''' <summary>
        ''' Names are compared in lower case, so the case of a column name does not matter, and a
        ''' prefix lets one reader carry columns from several tables. For example, with prefix "et_"
        ''' and columns "ET_EmailTemplateName", "Other", "et_emailtemplateid", the ID ordinal is 2,
        ''' the name ordinal is 0, and the XSLT and active ordinals are -1. If two columns share a
        ''' name, IndexOf keeps the first one.
        ''' </summary>
        Public Sub New(ByVal drReader As SqlClient.SqlDataReader,
                       Optional ByVal strFieldPrefix As String = Nothing)
            Dim lstFieldNames As List(Of String) = New List(Of String)

            For intPos As Integer = 0 To drReader.FieldCount - 1
                ' Lowering the names once here means each lookup below only has to lower its
                ' target.
                lstFieldNames.Add(drReader.GetName(intPos).ToLower)
            Next intPos

            ' If(strFieldPrefix, String.Empty) turns a Nothing prefix into an empty one, so the
            ' default call looks up the bare column name.
            Me.FieldEmailTemplateID = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "EmailTemplateID").ToLower)
            Me.FieldEmailTemplateName = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "EmailTemplateName").ToLower)
            Me.FieldEmailTemplateXslt = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "EmailTemplateXslt").ToLower)
            Me.FieldEmailTemplateActive = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "EmailTemplateActive").ToLower)
        End Sub
    End Class
#End Region 'Ordinals Class

#Region "Changes Structure"
    'Helps track changes during bulk insert/update.
    Public Structure Changes
        ''' <summary>
        ''' Total is computed once, in the constructor. For example, New Changes(2, 3, 1) gives
        ''' Total 6. Later writes to the public fields do not change it.
        ''' </summary>
        Public Total As Integer
        Public Inserted As Integer
        Public Updated As Integer
        Public Deleted As Integer

        Public Sub New(ByVal intInserted As Integer,
                       ByVal intUpdated As Integer,
                       ByVal intDeleted As Integer)
            Me.Total = (intInserted + intUpdated + intDeleted)
            Me.Inserted = intInserted
            Me.Updated = intUpdated
            Me.Deleted = intDeleted
        End Sub
    End Structure
#End Region 'Changes Structure

#Region "Public Properties"
    ''' <summary>
    ''' Changing the ID raises PropertyChanged but does not set the dirty flag. On a loaded record,
    ''' Save therefore sends no UPDATE for an ID change alone. UPDATE and DELETE also find the row
    ''' by this value.
    ''' </summary>
    Public Property EmailTemplateID As Guid
        Get
            Return Me.m_gEmailTemplateID
        End Get
        Set(value As Guid)
            If Not (Guid.Equals(Me.m_gEmailTemplateID, value)) Then
                Me.m_gEmailTemplateID = value
                Me.RaisePropertyChanged("EmailTemplateID")
            End If
        End Set
    End Property

    Public Property EmailTemplateName As String
        Get
            Return Me.m_strEmailTemplateName
        End Get
        Set(value As String)
            ' String.Equals is ordinal and case-sensitive here, so changing "Welcome" to "welcome"
            ' counts as a change and marks the record dirty. Assigning the current value raises no
            ' event and leaves the flag as it is.
            If Not (String.Equals(Me.m_strEmailTemplateName, value)) Then
                Me.m_strEmailTemplateName = value
                Me.m_blnIsDirty = True
                Me.RaisePropertyChanged("EmailTemplateName")
            End If
        End Set
    End Property

    Public Property EmailTemplateXslt As String
        Get
            Return Me.m_strEmailTemplateXslt
        End Get
        Set(value As String)
            ' The XSLT text follows the same rule as the name: a difference in case alone marks
            ' the record dirty and raises the event.
            If Not (String.Equals(Me.m_strEmailTemplateXslt, value)) Then
                Me.m_strEmailTemplateXslt = value
                Me.m_blnIsDirty = True
                Me.RaisePropertyChanged("EmailTemplateXslt")
            End If
        End Set
    End Property

    Public Property EmailTemplateActive As Boolean
        Get
            Return Me.m_blnEmailTemplateActive
        End Get
        Set(value As Boolean)
            ' The flag is never cleared by a setter. Toggling False to True and back again leaves
            ' the record dirty, even though the value once more matches the database.
            If Not (Boolean.Equals(Me.m_blnEmailTemplateActive, value)) Then
                Me.m_blnEmailTemplateActive = value
                Me.m_blnIsDirty = True
                Me.RaisePropertyChanged("EmailTemplateActive")
            End If
        End Set
    End Property
#End Region 'Public Properties

#Region "Events"
    ''' <summary>
    ''' Raised by the setters after the field has changed, carrying the property name. The
    ''' constructors and the saves that clear the flags do not raise it.
    ''' </summary>
    Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged
#End Region 'Events

#Region "Constructors"
    ''' <summary>
    ''' A new object gets a fresh Guid at once, so it has a key before any insert. It starts as new,
    ''' so its first Save inserts. Its strings stay Nothing and Active stays False until they are
    ''' set.
    ''' </summary>
    Public Sub New()
        Me.m_gEmailTemplateID = Guid.NewGuid
        Me.m_blnIsNew = True
    End Sub

    'Full Constructor
    Protected Sub New(ByVal drReader As SqlClient.SqlDataReader)
        ' Reads the fixed positions 0 to 3, which match the column order CreateSelect writes, so a
        ' reader built by another query must put the same columns first in that order. A record
        ' made here is neither new nor dirty.
        Me.m_gEmailTemplateID = If(drReader.Item(0) Is Nothing, Nothing, CType(drReader.Item(0), Guid))
        Me.m_strEmailTemplateName = drReader.Item(1)
        Me.m_strEmailTemplateXslt = drReader.Item(2)
        Me.m_blnEmailTemplateActive = drReader.Item(3)
    End Sub

    'Partial Constructor
    Public Sub New(ByVal drReader As SqlClient.SqlDataReader, ByVal oOrdinals As Ordinals)
        ' A field whose ordinal is -1 is skipped and keeps its default of Guid.Empty, Nothing or
        ' False. The record is neither new nor dirty, and SetParamsUpdate writes all four fields,
        ' so if one property is later changed and saved, Save also sends those defaults.
        If oOrdinals.FieldEmailTemplateID > -1 Then Me.m_gEmailTemplateID = If(drReader.Item(oOrdinals.FieldEmailTemplateID) Is Nothing, Nothing, CType(drReader.Item(oOrdinals.FieldEmailTemplateID), Guid))
        If oOrdinals.FieldEmailTemplateName > -1 Then Me.m_strEmailTemplateName = drReader.Item(oOrdinals.FieldEmailTemplateName)
        If oOrdinals.FieldEmailTemplateXslt > -1 Then Me.m_strEmailTemplateXslt = drReader.Item(oOrdinals.FieldEmailTemplateXslt)
        If oOrdinals.FieldEmailTemplateActive > -1 Then Me.m_blnEmailTemplateActive = drReader.Item(oOrdinals.FieldEmailTemplateActive)
    End Sub
#End Region 'Constructors

#Region "IDbEntity Implementation"

    'Raises event when property changes.
    Protected Sub RaisePropertyChanged(ByVal strPropertyName As String)
        ' Every setter routes through here, so a handler always receives this object as the sender
        ' and the property name as text.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))
    End Sub

    'Sets the insert params for this object.
    Protected Sub SetParamsInsert(ByVal scCommand As SqlClient.SqlCommand)
        ' Fills the parameters by index, so the order ID, name, XSLT, active must match the Add
        ' calls in CreateInsert. A Nothing name or XSLT is sent as DBNull. CObj gives If a common
        ' type, so it can choose between a String and DBNull.Value.
        scCommand.Parameters(0).Value = Me.m_gEmailTemplateID
        scCommand.Parameters(1).Value = If(CObj(Me.m_strEmailTemplateName), DBNull.Value)
        scCommand.Parameters(2).Value = If(CObj(Me.m_strEmailTemplateXslt), DBNull.Value)
        scCommand.Parameters(3).Value = Me.m_blnEmailTemplateActive
    End Sub

    'Sets the update params for this object.
    Protected Sub SetParamsUpdate(ByVal scCommand As SqlClient.SqlCommand)
        ' Uses the same index order as SetParamsInsert. CreateUpdate adds its parameters in that
        ' order even though its SQL names the ID last, and SQL Server binds parameters by name.
        scCommand.Parameters(0).Value = Me.m_gEmailTemplateID
        scCommand.Parameters(1).Value = Me.m_strEmailTemplateName
        scCommand.Parameters(2).Value = Me.m_strEmailTemplateXslt
        scCommand.Parameters(3).Value = Me.m_blnEmailTemplateActive
    End Sub

    'Sets the delete params for this object.
    Protected Sub SetParamsDelete(ByVal scCommand As SqlClient.SqlCommand)
        scCommand.Parameters(0).Value = Me.m_gEmailTemplateID
    End Sub

    'Sets this object's values into a row in a data table.
    Protected Sub SetRowMerge(ByVal drRow As DataRow)
        ' Positions 0 to 4 follow the columns of CreateBulkMergeTable, and position 4 is the
        ' __MODIFIED__ flag. The MERGE's insert branch ignores this flag, so a new record is
        ' inserted whether or not it was edited after construction.
        drRow(0) = Me.m_gEmailTemplateID
        drRow(1) = Me.m_strEmailTemplateName
        drRow(2) = Me.m_strEmailTemplateXslt
        drRow(3) = Me.m_blnEmailTemplateActive
        drRow(4) = Me.m_blnIsDirty
    End Sub

    'Sets this object's values into a row in a data table.
    Protected Sub SetRowDelete(ByVal drRow As DataRow)
        ' Only the key is needed, because the joined DELETE matches on EmailTemplateID alone.
        drRow(0) = Me.m_gEmailTemplateID
    End Sub

#End Region 'IDbEntity Implementation

#Region "Helper Methods"

    'Retrieves the total number of records.
    Public Shared Function GetCount(ByVal scConnection As SqlClient.SqlConnection,
                                    Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Integer
        ' With no WHERE clauses CreateCount counts every row. The Object returned by
        ' LoadFromScalar is converted to Integer when this function returns.
        Using scCommand As SqlClient.SqlCommand = CreateCount(astrWhere:=Nothing, aspParams:=Nothing, scConnection:=scConnection, stTransaction:=stTransaction)
            Return LoadFromScalar(scCommand)
        End Using
    End Function

    'Retrieves all records.
    Public Shared Function LoadAll(ByVal scConnection As SqlClient.SqlConnection,
                                   Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As List(Of DbPcsEmailTemplate)
        ' No sort is given, so the list follows whatever order the server returns. An empty table
        ' gives an empty list, not Nothing.
        Using scCommand As SqlClient.SqlCommand = CreateSelect(astrWhere:=Nothing, aspParams:=Nothing, astrSort:=Nothing, scConnection:=scConnection, stTransaction:=stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    'Retrieves a record uniquely identified by its ID.
    Public Shared Function LoadByID(ByVal gEmailTemplateID As Guid,
                                     ByVal scConnection As SqlClient.SqlConnection,
                                     Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As DbPcsEmailTemplate
        ' The ID is passed as a UniqueIdentifier parameter. When no row matches, LoadFromCommand
        ' returns Nothing, so the caller must check for it.
        Using scCommand As SqlClient.SqlCommand = CreateSelect(scConnection:=scConnection,
                                                               stTransaction:=stTransaction,
                                                               astrWhere:={"[EmailTemplateID] = @EmailTemplateID"},
                                                               aspParams:={CreateParam("@EmailTemplateID", SqlDbType.UniqueIdentifier, gEmailTemplateID)},
                                                               astrSort:=Nothing)
            Return LoadFromCommand(scCommand)
        End Using
    End Function

    'Saves this record.
    Public Sub Save(ByVal scConnection As SqlClient.SqlConnection,
                    Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing)
        ' A new record is inserted and a dirty one is updated. A record that is neither sends no
        ' command, so calling Save twice in a row costs at most one round trip.
        If Me.m_blnIsNew Then
            Using scCommand As SqlClient.SqlCommand = CreateInsert(scConnection:=scConnection, stTransaction:=stTransaction)
                Me.SetParamsInsert(scCommand)
                scCommand.ExecuteNonQuery()
                ' The flags are cleared only after ExecuteNonQuery returns. If it throws, the
                ' record stays new, so a retry sends the same INSERT again.
                Me.m_blnIsNew = False
                Me.m_blnIsDirty = False
            End Using
        ElseIf Me.m_blnIsDirty Then
            Using scCommand As SqlClient.SqlCommand = CreateUpdate(scConnection:=scConnection, stTransaction:=stTransaction)
                Me.SetParamsUpdate(scCommand)
                ' The affected-row count is not checked. An UPDATE that matches no row, for
                ' example because the row was deleted elsewhere, still clears the dirty flag.
                scCommand.ExecuteNonQuery()
                Me.m_blnIsNew = False
                Me.m_blnIsDirty = False
            End Using
        End If
    End Sub

    'Deletes this record.
    Public Sub Delete(ByVal scConnection As SqlClient.SqlConnection,
                      Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing)
        ' A record that was never inserted has no row to delete, so no command is sent. Neither
        ' flag changes after a delete, so a later Save sees a record that is not new and sends an
        ' UPDATE rather than an INSERT.
        If Not (Me.m_blnIsNew) Then
            Using scCommand As SqlClient.SqlCommand = CreateDelete(scConnection:=scConnection, stTransaction:=stTransaction)
                Me.SetParamsDelete(scCommand)
                scCommand.ExecuteNonQuery()
            End Using
        End If
    End Sub

    'Save all new and dirty records in collection.
    Public Shared Function Save(ByVal lstRecords As List(Of DbPcsEmailTemplate),
                                ByVal scConnection As SqlClient.SqlConnection,
                                Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Changes
        ' Only new or dirty records go to the merge, so clean ones cost no upload. An empty or
        ' all-clean list still creates, fills and drops #Source, and returns a Changes of all
        ' zeros.
        Dim lnkChanges As LinkedList(Of DbPcsEmailTemplate) = New LinkedList(Of DbPcsEmailTemplate)

        For Each oRecord As DbPcsEmailTemplate In lstRecords
            If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then
                lnkChanges.AddLast(oRecord)
            End If
        Next oRecord

        Return BulkMerge(atRecords:=lnkChanges.ToArray,
                         blnInsert:=True,
                         blnUpdate:=True,
                         blnDelete:=False,
                         scConnection:=scConnection,
                         stTransaction:=stTransaction)
    End Function

    'Make sure only records in the collection exist in the database.
    Public Shared Function Sync(ByVal lstRecords As List(Of DbPcsEmailTemplate),
                                ByVal scConnection As SqlClient.SqlConnection,
                                Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Changes
        ' Passes every record, clean or not, because with deletes turned on, any table row missing
        ' from #Source is deleted. Clean records still match, so they are kept, but their
        ' __MODIFIED__ value of 0 blocks an update. For example, with table rows A, B and C, and a
        ' list holding A clean, B dirty and a new D, the result is B updated, D inserted and C
        ' deleted: Changes(1, 1, 1). An empty list deletes every row.
        Return BulkMerge(atRecords:=lstRecords.ToArray,
                         blnInsert:=True,
                         blnUpdate:=True,
                         blnDelete:=True,
                         scConnection:=scConnection,
                         stTransaction:=stTransaction)
    End Function

    'Delete all records in the collection from the database.
    Public Shared Function Delete(ByVal lstRecords As List(Of DbPcsEmailTemplate),
                                  ByVal scConnection As SqlClient.SqlConnection,
                                  Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Integer
        ' Sends every record's ID, including records still marked new. An ID not in the table
        ' deletes nothing. The result is the server's count of deleted rows, and the records'
        ' flags are left unchanged.
        Return BulkDelete(atRecords:=lstRecords.ToArray,
                          scConnection:=scConnection,
                          stTransaction:=stTransaction)
    End Function

#End Region 'Helper Methods

#Region "Protected Helper Methods"
    'Merges the list of records with the database.
    Protected Shared Function BulkMerge(ByVal atRecords As DbPcsEmailTemplate(),
                                        ByVal blnInsert As Boolean,
                                        ByVal blnUpdate As Boolean,
                                        ByVal blnDelete As Boolean,
                                        ByVal scConnection As SqlClient.SqlConnection,
                                        ByVal stTransaction As SqlClient.SqlTransaction) As Changes
        ' Keeps its zero default if the merge never runs. It is returned only on the success path.
        Dim udtChanges As Changes
        ' The error is held rather than thrown from Catch so the Finally block can tell a failed
        ' run from a good one. It is rethrown only after the Finally block has run.
        Dim oError As Exception = Nothing

        ' #Source is local to this connection's session, so the create, the bulk copy, the MERGE
        ' and the drop must all run on scConnection. It is created before the Try, so if CREATE
        ' TABLE fails there is nothing to drop and the exception goes straight to the caller. The
        ' CREATE also fails if a #Source is still on the connection, which is the case after a
        ' failed run inside a transaction until the caller rolls it back.
        CreateMergeSourceTempTable(scConnection:=scConnection, stTransaction:=stTransaction)

        Try
            ' Upload, MERGE and output reading run in this order inside the Try, so any failure
            ' reaches the Finally block while #Source still exists.
            UploadMergeRecordsToTemp(atRecords:=atRecords, scConnection:=scConnection, stTransaction:=stTransaction)

            Using scMerge As SqlClient.SqlCommand = CreateBulkMerge(blnInsert:=blnInsert,
                                                                    blnUpdate:=blnUpdate,
                                                                    blnDelete:=blnDelete,
                                                                    astrPartitionFields:=Nothing,
                                                                    scConnection:=scConnection,
                                                                    stTransaction:=stTransaction)
                ' ProcessMerge runs the MERGE batch and reads all of its output before the Using
                ' disposes the command.
                udtChanges = ProcessMerge(atRecords:=atRecords, scMerge:=scMerge, scConnection:=scConnection, stTransaction:=stTransaction)
            End Using
        Catch ex As Exception
            oError = ex
        Finally
            'After an error inside a transaction, don't drop the table: the transaction may no
            'longer accept commands, and rolling it back also undoes the CREATE TABLE made in it.
            'Otherwise drop it, because a temp table outlives a commit and the next bulk call on
            'this connection creates it again.
            If oError Is Nothing OrElse stTransaction Is Nothing Then
                Call DropSourceTempTable(scConnection:=scConnection, stTransaction:=stTransaction)
            End If
        End Try

        If oError IsNot Nothing Then Throw oError

        'Otherwise, if everything went well, then mark all records as clean.
        'NOTE: All records will be marked as clean even though some may not be saved,
        'but there's nothing that can be done about that because we don't know
        'which records were skipped (no more information available from the merge output).
        For Each oRecord As DbPcsEmailTemplate In atRecords
            oRecord.m_blnIsNew = False
            oRecord.m_blnIsDirty = False
        Next oRecord

        ' The counts come from the MERGE output rows, not from atRecords. A clean record in a Sync
        ' adds nothing, so Total can be smaller than the number of records passed in.
        Return udtChanges
    End Function

    'Deletes the list of records from the database.
    Protected Shared Function BulkDelete(ByVal atRecords As DbPcsEmailTemplate(),
                                         ByVal scConnection As SqlClient.SqlConnection,
                                         ByVal stTransaction As SqlClient.SqlTransaction) As Integer
        ' Holds the DELETE's row count. It stays 0 if the DELETE never runs.
        Dim intDeleted As Integer
        Dim oError As Exception = Nothing

        ' The delete layout of #Source has only the ID column. It shares its name with the merge
        ' layout, so a merge and a delete cannot both hold #Source on one connection at the same
        ' time.
        CreateDeleteSourceTempTable(scConnection:=scConnection, stTransaction:=stTransaction)

        Try
            Using dtChanges As DataTable = CreateBulkDeleteTable()
                For Each oRecord As DbPcsEmailTemplate In atRecords
                    Dim drRow As DataRow = dtChanges.NewRow
                    ' SetRowDelete writes the ID into position 0, the only column of the DataTable
                    ' built by CreateBulkDeleteTable.
                    oRecord.SetRowDelete(drRow)
                    dtChanges.Rows.Add(drRow)
                Next oRecord

                ' When stTransaction is set, the bulk copy joins it, so the uploaded IDs and the
                ' later DELETE commit or roll back together with the caller's other work.
                Using sbcCopy As SqlClient.SqlBulkCopy = New SqlClient.SqlBulkCopy(connection:=scConnection,
                                                                                   copyOptions:=SqlClient.SqlBulkCopyOptions.Default,
                                                                                   externalTransaction:=stTransaction)
                    sbcCopy.DestinationTableName = "#Source"

                    For Each oColumn As DataColumn In dtChanges.Columns
                        ' Columns are mapped by name rather than by position, so the copy depends
                        ' on the DataTable column names matching the #Source column names.
                        sbcCopy.ColumnMappings.Add(New SqlClient.SqlBulkCopyColumnMapping(oColumn.ColumnName, oColumn.ColumnName))
                    Next oColumn

                    sbcCopy.WriteToServer(dtChanges)
                End Using
            End Using

            Using scCommand As SqlClient.SqlCommand = CreateBulkDelete(scConnection:=scConnection, stTransaction:=stTransaction)
                ' ExecuteNonQuery returns the number of table rows deleted. An ID listed twice in
                ' #Source still removes its row only once.
                intDeleted = scCommand.ExecuteNonQuery
            End Using
        Catch ex As Exception
            oError = ex
        Finally
            'After an error inside a transaction, don't drop the table: the transaction may no
            'longer accept commands, and rolling it back also undoes the CREATE TABLE made in it.
            'Otherwise drop it, because a temp table outlives a commit and the next bulk call on
            'this connection creates it again.
            If oError Is Nothing OrElse stTransaction Is Nothing Then
                Call DropSourceTempTable(scConnection:=scConnection, stTransaction:=stTransaction)
            End If
        End Try

        If oError IsNot Nothing Then Throw oError

        Return intDeleted
    End Function

    'Parses the results of the bulk merge and returns the number of changes.
    Protected Shared Function ProcessMerge(ByVal atRecords As DbPcsEmailTemplate(),
                                           ByVal scMerge As SqlClient.SqlCommand,
                                           ByVal scConnection As SqlClient.SqlConnection,
                                           ByVal stTransaction As SqlClient.SqlTransaction) As Changes
        ' All three counters start at 0 and grow by one for each matching output row.
        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer

        ' The batch declares @Output, runs the MERGE into it, and then selects it. The reader
        ' therefore sees one row for each target row the MERGE inserted, updated or deleted.
        Using srReader As SqlClient.SqlDataReader = scMerge.ExecuteReader
            Try
                'Read the action from the result of the merge.
                Do While srReader.Read
                    ' $action returns INSERT, UPDATE or DELETE in upper case, and lowering the
                    ' value lets the Case labels match. Only column 0 is read here. The record
                    ' index in column 1 plays no part in the counts.
                    Select Case CStr(srReader(0)).ToLowerInvariant
                        Case "insert"
                            intInserted += 1
                        Case "update"
                            intUpdated += 1
                        Case "delete"
                            intDeleted += 1
                    End Select
                Loop
            Finally
                ' Closing the reader in Finally ends it even when reading throws, before the Using
                ' disposes it.
                srReader.Close()
            End Try
        End Using

        ' For example, output rows INSERT, UPDATE, UPDATE give New Changes(1, 2, 0), with Total 3.
        Return New Changes(intInserted, intUpdated, intDeleted)
    End Function

    'Inserts the list of records into the temp table.
    Protected Shared Sub UploadMergeRecordsToTemp(ByVal atRecords As DbPcsEmailTemplate(),
                                                  ByVal scConnection As SqlClient.SqlConnection,
                                                  ByVal stTransaction As SqlClient.SqlTransaction)
        ' Rows are built in the order of atRecords, one row per record, with SetRowMerge filling
        ' each row by position.
        Using dtChanges As DataTable = CreateBulkMergeTable()
            For Each oRecord As DbPcsEmailTemplate In atRecords
                Dim drRow As DataRow = dtChanges.NewRow
                oRecord.SetRowMerge(drRow)
                dtChanges.Rows.Add(drRow)
            Next oRecord

            Using sbcCopy As SqlClient.SqlBulkCopy = New SqlClient.SqlBulkCopy(connection:=scConnection,
                                                                               copyOptions:=SqlClient.SqlBulkCopyOptions.Default,
                                                                               externalTransaction:=stTransaction)
                sbcCopy.DestinationTableName = "#Source"

                For Each oColumn As DataColumn In dtChanges.Columns
                    ' Mapping by name is needed because the DataTable has five columns while
                    ' #Source has six. __RecordIndex__ is left unmapped, so its IDENTITY fills it
                    ' with values counting up from 0.
                    sbcCopy.ColumnMappings.Add(New SqlClient.SqlBulkCopyColumnMapping(oColumn.ColumnName, oColumn.ColumnName))
                Next oColumn

                ' Writes all rows in one bulk operation on the caller's connection, and inside the
                ' transaction when one is given. An empty DataTable writes nothing, and the MERGE
                ' then runs against an empty source.
                sbcCopy.WriteToServer(dtChanges)
            End Using
        End Using
    End Sub

    'Creates the temp table for the merge operation.
    Protected Shared Sub CreateMergeSourceTempTable(ByVal scConnection As SqlClient.SqlConnection,
                                                    ByVal stTransaction As SqlClient.SqlTransaction)
        ' The name is VARCHAR and the XSLT is NVARCHAR, matching the parameter types in
        ' CreateInsert and CreateUpdate. __RecordIndex__ is IDENTITY(0, 1), so each uploaded row
        ' is numbered from 0. __MODIFIED__ is NOT NULL, so every uploaded row must carry the flag,
        ' and SetRowMerge sets it for each row.
        Dim strTempTable As String = "CREATE TABLE [#Source] ([EmailTemplateID] UNIQUEIDENTIFIER, [EmailTemplateName] VARCHAR(MAX), [EmailTemplateXslt] NVARCHAR(MAX), [EmailTemplateActive] BIT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"

        Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(cmdText:=strTempTable, connection:=scConnection, transaction:=stTransaction)
            ' The same per-command limit as every other command built here. The bulk copies in
            ' this class do not set a timeout of their own.
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    'Creates the temp table for the delete operation.
    Protected Shared Sub CreateDeleteSourceTempTable(ByVal scConnection As SqlClient.SqlConnection,
                                                     ByVal stTransaction As SqlClient.SqlTransaction)
        ' The delete layout holds only the key, because CreateBulkDelete joins on EmailTemplateID
        ' alone.
        Dim strTempTable As String = "CREATE TABLE [#Source] ([EmailTemplateID] UNIQUEIDENTIFIER)"

        Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(cmdText:=strTempTable, connection:=scConnection, transaction:=stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    'Drops the temp table for the merge or delete operation. 
    Protected Shared Sub DropSourceTempTable(ByVal scConnection As SqlClient.SqlConnection,
                                             ByVal stTransaction As SqlClient.SqlTransaction)
        ' Drops by the fixed name, so it removes whichever #Source layout, merge or delete, is on
        ' the connection. It fails if none exists.
        Dim strTempTable As String = "DROP TABLE [#Source]"

        Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(cmdText:=strTempTable, connection:=scConnection, transaction:=stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    'Creates a data table with the structure needed for bulk merge.
    Protected Shared Function CreateBulkMergeTable() As DataTable
        ' The DataTable's own name has no effect on where the rows go, because each bulk copy sets
        ' its destination to #Source itself.
        Dim dtTable As DataTable = New DataTable("EmailTemplates")
        dtTable.Columns.Add("EmailTemplateID", GetType(Guid))
        dtTable.Columns.Add("EmailTemplateName", GetType(String))
        dtTable.Columns.Add("EmailTemplateXslt", GetType(String))
        dtTable.Columns.Add("EmailTemplateActive", GetType(Boolean))
        ' This column's position, 4, matches drRow(4) in SetRowMerge, and its name matches the
        ' __MODIFIED__ column of #Source.
        dtTable.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        Return dtTable
    End Function

    'Creates a data table with the structure needed for bulk delete.
    Protected Shared Function CreateBulkDeleteTable() As DataTable
        ' One column, named to match #Source and filled at position 0 by SetRowDelete.
        Dim dtTable As DataTable = New DataTable("EmailTemplates")
        dtTable.Columns.Add("EmailTemplateID", GetType(Guid))
        Return dtTable
    End Function

    'Executes a command and returns its scalar result.
    Protected Shared Function LoadFromScalar(ByVal scCommand As SqlClient.SqlCommand) As Object
        ' ExecuteScalar returns the first column of the first row, which for COUNT(*) is a boxed
        ' Integer.
        Return scCommand.ExecuteScalar
    End Function

    'Loads a record from a command.
    Protected Shared Function LoadFromCommand(ByVal scCommand As SqlClient.SqlCommand) As DbPcsEmailTemplate
        Dim oEmailTemplate As DbPcsEmailTemplate = Nothing

        Using srReader As SqlClient.SqlDataReader = scCommand.ExecuteReader
            Try
                ' Reads at most one row, using the positional full constructor. Any further rows
                ' are ignored, and no row leaves the result as Nothing.
                If srReader.Read Then oEmailTemplate = New DbPcsEmailTemplate(srReader)
            Finally
                srReader.Close()
            End Try
        End Using

        Return oEmailTemplate
    End Function

    'Loads all records from a command into a list.
    Protected Shared Function LoadFromCommandList(ByVal scCommand As SqlClient.SqlCommand) As List(Of DbPcsEmailTemplate)
        Dim lstEmailTemplates As List(Of DbPcsEmailTemplate) = New List(Of DbPcsEmailTemplate)

        Using srReader As SqlClient.SqlDataReader = scCommand.ExecuteReader
            Try
                Do While srReader.Read
                    ' Each row becomes a new object that is neither new nor dirty, added in reader
                    ' order.
                    lstEmailTemplates.Add(New DbPcsEmailTemplate(srReader))
                Loop
            Finally
                srReader.Close()
            End Try
        End Using

        Return lstEmailTemplates
    End Function

#End Region 'Protected Helper Methods

#Region "Private Helper Methods"

    'Creates a parameter for use in a command.
    Protected Shared Function CreateParam(ByVal strName As String,
                                          ByVal sdtType As SqlDbType,
                                          ByVal objValue As Object) As SqlClient.SqlParameter
        ' The SQL type is set explicitly, so the value is sent as that type. LoadByID and
        ' LoadByName build their WHERE parameters this way.
        Return New SqlClient.SqlParameter(strName, sdtType) With {.Value = objValue}
    End Function

    'Creates a SELECT COUNT command.
    Protected Shared Function CreateCount(ByVal astrWhere As String(),
                                          ByVal aspParams As SqlClient.SqlParameter(),
                                          ByVal scConnection As SqlClient.SqlConnection,
                                          ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        ' COUNT(*) counts all rows that pass the optional WHERE, and returns 0 for an empty table.
        Dim strSQL As String = "SELECT COUNT(*)" & vbCrLf & "FROM [EmailTemplates]"

        If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then
            ' Each clause is wrapped in parentheses and the clauses are joined with AND. For
            ' example, {"A = 1", "B = 2"} becomes WHERE (A = 1) then a new line with AND (B = 2).
            ' The clause text goes into the SQL verbatim, so values belong in aspParams.
            strSQL += String.Concat(vbCrLf, "WHERE (", String.Join(")" & vbCrLf & "AND (", astrWhere), ")")
        End If

        Dim scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(cmdText:=strSQL, connection:=scConnection, transaction:=stTransaction) With {.CommandTimeout = SQLTIMEOUT}

        If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then
            ' The parameter names must match the names used in the WHERE strings. Nothing or an
            ' empty array adds no parameters.
            scCommand.Parameters.AddRange(aspParams)
        End If

        Return scCommand
    End Function

    'Creates a SELECT command.
    Protected Shared Function CreateSelect(ByVal astrWhere As String(),
                                           ByVal aspParams As SqlClient.SqlParameter(),
                                           ByVal astrSort As String(),
                                           ByVal scConnection As SqlClient.SqlConnection,
                                           ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        ' A limit of -1 tells the other overload to write no TOP clause.
        Return CreateSelect(astrWhere:=astrWhere,
                            aspParams:=aspParams,
                            astrSort:=astrSort,
                            intLimit:=-1,
                            scConnection:=scConnection,
                            stTransaction:=stTransaction)
    End Function

    'Creates a SELECT command with a maximum number of records.
    Protected Shared Function CreateSelect(ByVal astrWhere As String(),
                                           ByVal aspParams As SqlClient.SqlParameter(),
                                           ByVal astrSort As String(),
                                           ByVal intLimit As Integer,
                                           ByVal scConnection As SqlClient.SqlConnection,
                                           ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        Dim strSQL As String

        ' Any negative limit gives a plain SELECT. A limit of 5 writes SELECT TOP (5), and a limit
        ' of 0 writes TOP (0), which returns no rows.
        If intLimit < 0 Then
            strSQL = "SELECT "
        Else
            strSQL = "SELECT TOP (" & CStr(intLimit) & ") "
        End If

        ' This column order is what the full constructor reads by position 0 to 3, so reordering
        ' it here breaks LoadFromCommand and LoadFromCommandList.
        strSQL += "[EmailTemplateID], [EmailTemplateName], [EmailTemplateXslt], [EmailTemplateActive]" & vbCrLf & "FROM [EmailTemplates]"

        If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then
            strSQL += String.Concat(vbCrLf, "WHERE (", String.Join(")" & vbCrLf & "AND (", astrWhere), ")")
        End If

        If astrSort IsNot Nothing AndAlso astrSort.Length > 0 Then
            ' Sort terms are joined by commas and inserted verbatim. For example,
            ' {"[EmailTemplateName] DESC"} gives ORDER BY [EmailTemplateName] DESC.
            strSQL += vbCrLf & "ORDER BY " & String.Join(", ", astrSort)
        End If

        ' The command is returned without being executed, and callers dispose it in a Using block.
        Dim scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(cmdText:=strSQL, connection:=scConnection, transaction:=stTransaction) With {.CommandTimeout = SQLTIMEOUT}

        If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then
            scCommand.Parameters.AddRange(aspParams)
        End If

        Return scCommand
    End Function

    'Creates an INSERT command.
    Protected Shared Function CreateInsert(ByVal scConnection As SqlClient.SqlConnection,
                                           ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        ' The parameters are added below without values. SetParamsInsert fills them later by
        ' index, so the order of the Add calls is fixed.
        Dim strSQL As String = "INSERT INTO [EmailTemplates] ([EmailTemplateID], [EmailTemplateName], [EmailTemplateXslt], [EmailTemplateActive])" &
                               vbCrLf & "VALUES (@EmailTemplateID, @EmailTemplateName, @EmailTemplateXslt, @EmailTemplateActive)"

        Dim scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(cmdText:=strSQL, connection:=scConnection, transaction:=stTransaction) With {.CommandTimeout = SQLTIMEOUT}

        scCommand.Parameters.Add("@EmailTemplateID", SqlDbType.UniqueIdentifier)
        ' VarChar for the name and NVarChar for the XSLT, matching the types used in #Source and
        ' in LoadByName.
        scCommand.Parameters.Add("@EmailTemplateName", SqlDbType.VarChar)
        scCommand.Parameters.Add("@EmailTemplateXslt", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@EmailTemplateActive", SqlDbType.Bit)
        Return scCommand
    End Function

    'Creates an UPDATE command.
    Protected Shared Function CreateUpdate(ByVal scConnection As SqlClient.SqlConnection,
                                           ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        ' The ID appears only in the WHERE clause, so an UPDATE never changes a row's key.
        Dim strSQL As String = "UPDATE [EmailTemplates]" & vbCrLf &
                               "SET [EmailTemplateName] = @EmailTemplateName, [EmailTemplateXslt] = @EmailTemplateXslt, [EmailTemplateActive] = @EmailTemplateActive" &
                               vbCrLf & "WHERE ([EmailTemplateID] = @EmailTemplateID)"

        Dim scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(cmdText:=strSQL, connection:=scConnection, transaction:=stTransaction) With {.CommandTimeout = SQLTIMEOUT}

        ' Added in the same order as in CreateInsert, so the shared index order in SetParamsUpdate
        ' lines up.
        scCommand.Parameters.Add("@EmailTemplateID", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@EmailTemplateName", SqlDbType.VarChar)
        scCommand.Parameters.Add("@EmailTemplateXslt", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@EmailTemplateActive", SqlDbType.Bit)
        Return scCommand
    End Function

    'Creates a DELETE command.
    Protected Shared Function CreateDelete(ByVal scConnection As SqlClient.SqlConnection,
                                           ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        ' Deletes at most the row whose key equals the parameter. A missing row deletes nothing
        ' and raises no error.
        Dim strSQL As String = "DELETE FROM [EmailTemplates]" & vbCrLf &
                               "WHERE [EmailTemplateID] = @EmailTemplateID"

        Dim scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(cmdText:=strSQL, connection:=scConnection, transaction:=stTransaction) With {.CommandTimeout = SQLTIMEOUT}

        scCommand.Parameters.Add("@EmailTemplateID", SqlDbType.UniqueIdentifier)
        Return scCommand
    End Function

    'Creates a MERGE command.
    Protected Shared Function CreateBulkMerge(ByVal blnInsert As Boolean,
                                              ByVal blnUpdate As Boolean,
                                              ByVal blnDelete As Boolean,
                                              ByVal astrPartitionFields As String(),
                                              ByVal scConnection As SqlClient.SqlConnection,
                                              ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        ' In the ON clause, two non-NULL IDs match when they are equal, and two NULL IDs also
        ' match. For example, a source row with a NULL ID matches a table row whose ID is NULL,
        ' whereas plain equality would not.
        Dim strSQL As String = "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbCrLf &
                               "MERGE INTO [EmailTemplates] AS d" & vbCrLf &
                               "USING [#Source] AS s" & vbCrLf &
                               "ON (((d.[EmailTemplateID] IS NOT NULL AND s.[EmailTemplateID] IS NOT NULL AND d.[EmailTemplateID] = s.[EmailTemplateID]) OR (d.[EmailTemplateID] IS NULL AND s.[EmailTemplateID] IS NULL)))" & vbCrLf

        If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
            ' Adds an equality for each field to the match. For example, {"A", "B"} appends AND
            ' (d.[A] = s.[A]) AND (d.[B] = s.[B]), with each name escaped by EscapeSqlName.
            strSQL += String.Concat("AND (", String.Join(") AND (", astrPartitionFields.Select(Function(strField) "d." & EscapeSqlName(strField) & " = s." & EscapeSqlName(strField)).ToArray), ")") & vbCrLf
        End If

        ' Inserts each #Source row that has no matching table row, whatever its __MODIFIED__
        ' value.
        If blnInsert Then
            strSQL += "WHEN NOT MATCHED BY TARGET" & vbCrLf
            strSQL += "    THEN INSERT ([EmailTemplateID], [EmailTemplateName], [EmailTemplateXslt], [EmailTemplateActive])" & vbCrLf
            strSQL += "    VALUES (s.[EmailTemplateID], s.[EmailTemplateName], s.[EmailTemplateXslt], s.[EmailTemplateActive])" & vbCrLf
        End If

        ' With deletes on, any table row not matched by a #Source row is deleted, which is what
        ' lets Sync make the table equal the list.
        If blnDelete Then
            If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
                strSQL += String.Concat("WHEN NOT MATCHED BY SOURCE AND (", String.Join(") AND (", astrPartitionFields.Select(Function(strField) "d." & EscapeSqlName(strField) & " = @" & strField).ToArray), ")") & vbCrLf
            Else
                strSQL += "WHEN NOT MATCHED BY SOURCE" & vbCrLf
            End If
            strSQL += "    THEN DELETE" & vbCrLf
        End If

        If blnUpdate Then
            ' Matched rows are updated only where the flag is 1. The name is not qualified, and it
            ' resolves to #Source because EmailTemplates has no such column.
            strSQL += "WHEN MATCHED AND " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & vbCrLf
            strSQL += "    THEN UPDATE SET d.[EmailTemplateName] = s.[EmailTemplateName], d.[EmailTemplateXslt] = s.[EmailTemplateXslt], d.[EmailTemplateActive] = s.[EmailTemplateActive]" & vbCrLf
        End If
        ' OUTPUT writes one row for each affected target row into @Output, and the final SELECT
        ' returns those rows as the result set that ProcessMerge reads.
        strSQL += "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbCrLf
        strSQL += "SELECT * FROM @Output"

        ' No parameters are added, because every value comes from #Source.
        Return New SqlClient.SqlCommand(cmdText:=strSQL, connection:=scConnection, transaction:=stTransaction) With {.CommandTimeout = SQLTIMEOUT}
    End Function

    'Creates a DELETE command for all records in the temp/source table.
    Protected Shared Function CreateBulkDelete(ByVal scConnection As SqlClient.SqlConnection,
                                               ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        ' The join uses the same NULL-aware key match as the MERGE, so a NULL ID in #Source
        ' deletes a table row whose ID is NULL.
        Dim strSQL As String = "DELETE d" & vbCrLf &
                               "FROM [EmailTemplates] d" & vbCrLf &
                               "INNER JOIN [#Source] s ON (((d.[EmailTemplateID] IS NOT NULL AND s.[EmailTemplateID] IS NOT NULL AND d.[EmailTemplateID] = s.[EmailTemplateID]) OR (d.[EmailTemplateID] IS NULL AND s.[EmailTemplateID] IS NULL)))"

        Return New SqlClient.SqlCommand(cmdText:=strSQL, connection:=scConnection, transaction:=stTransaction) With {.CommandTimeout = SQLTIMEOUT}
    End Function

    'Creates a SQL friendly version of a database identifier (or name) by wrapping it in brackets.
    Protected Shared Function EscapeSqlName(ByVal strName As String) As String
        ' Doubles any closing bracket so the name cannot end the identifier early. For example,
        ' "a]b" becomes "[a]]b]".
        Return String.Concat("[", strName.Replace("]", "]]"), "]")
    End Function

    ''' <summary>
    ''' Looks a template up by exact name. Whether case matters depends on the column's collation.
    ''' If several rows share the name, only the first one returned is loaded, and if none does, the
    ''' result is Nothing.
    ''' </summary>
    Public Shared Function LoadByName(strEmailTemplateName As String, scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As DbPcsEmailTemplate
        Using scCommand As SqlClient.SqlCommand = CreateSelect(scConnection:=scConnection,
                                                               stTransaction:=stTransaction,
                                                               astrWhere:={"[EmailTemplateName] = @EmailTemplateName"},
                                                               aspParams:={CreateParam("@EmailTemplateName", SqlDbType.VarChar, strEmailTemplateName)},
                                                               astrSort:=Nothing)
            Return LoadFromCommand(scCommand)
        End Using
    End Function

#End Region 'Private Helper Methods

#Region "Async Methods"

    'Retrieves the total number of records.
    Public Shared Async Function GetCountAsync(ByVal scConnection As SqlClient.SqlConnection,
                                               Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of Integer)
        ' The Using keeps the command alive until the awaited scalar has come back.
        Using scCommand As SqlClient.SqlCommand = CreateCount(astrWhere:=Nothing, aspParams:=Nothing, scConnection:=scConnection, stTransaction:=stTransaction)
            Return Await LoadFromScalarAsync(scCommand)
        End Using
    End Function

    'Retrieves all records.
    Public Shared Async Function LoadAllAsync(ByVal scConnection As SqlClient.SqlConnection,
                                              Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of List(Of DbPcsEmailTemplate))
        ' Same query as LoadAll, with rows read asynchronously.
        Using scCommand As SqlClient.SqlCommand = CreateSelect(astrWhere:=Nothing, aspParams:=Nothing, astrSort:=Nothing, scConnection:=scConnection, stTransaction:=stTransaction)
            Return Await LoadFromCommandListAsync(scCommand)
        End Using
    End Function

    'Retrieves a record uniquely identified by its ID.
    Public Shared Async Function LoadByIDAsync(ByVal gEmailTemplateID As Guid,
                                               ByVal scConnection As SqlClient.SqlConnection,
                                               Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of DbPcsEmailTemplate)
        ' Returns Nothing when no row matches, the same as LoadByID.
        Using scCommand As SqlClient.SqlCommand = CreateSelect(scConnection:=scConnection,
                                                               stTransaction:=stTransaction,
                                                               astrWhere:={"[EmailTemplateID] = @EmailTemplateID"},
                                                               aspParams:={CreateParam("@EmailTemplateID", SqlDbType.UniqueIdentifier, gEmailTemplateID)},
                                                               astrSort:=Nothing)
            Return Await LoadFromCommandAsync(scCommand)
        End Using
    End Function

    'Saves this record.
    Public Async Function SaveAsync(ByVal scConnection As SqlClient.SqlConnection,
                                    Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Task
        ' Same branches and flag handling as Save. The flags are cleared only after the awaited
        ' command completes without throwing.
        If Me.m_blnIsNew Then
            Using scCommand As SqlClient.SqlCommand = CreateInsert(scConnection:=scConnection, stTransaction:=stTransaction)
                Me.SetParamsInsert(scCommand)
                Await scCommand.ExecuteNonQueryAsync()
                Me.m_blnIsNew = False
                Me.m_blnIsDirty = False
            End Using
        ElseIf Me.m_blnIsDirty Then
            Using scCommand As SqlClient.SqlCommand = CreateUpdate(scConnection:=scConnection, stTransaction:=stTransaction)
                Me.SetParamsUpdate(scCommand)
                Await scCommand.ExecuteNonQueryAsync()
                Me.m_blnIsNew = False
                Me.m_blnIsDirty = False
            End Using
        End If
    End Function

    'Deletes this record.
    Public Async Function DeleteAsync(ByVal scConnection As SqlClient.SqlConnection,
                                      Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Task
        ' A record still marked new sends no command, and the flags stay as they were, the same as
        ' Delete.
        If Not (Me.m_blnIsNew) Then
            Using scCommand As SqlClient.SqlCommand = CreateDelete(scConnection:=scConnection, stTransaction:=stTransaction)
                Me.SetParamsDelete(scCommand)
                Await scCommand.ExecuteNonQueryAsync()
            End Using
        End If
    End Function

    'Save all new and dirty records in collection.
    Public Shared Async Function SaveAsync(ByVal lstRecords As List(Of DbPcsEmailTemplate),
                                           ByVal scConnection As SqlClient.SqlConnection,
                                           Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of Changes)
        ' Filters new or dirty records exactly as Save does, so clean records are not uploaded.
        Dim lnkChanges As LinkedList(Of DbPcsEmailTemplate) = New LinkedList(Of DbPcsEmailTemplate)

        For Each oRecord As DbPcsEmailTemplate In lstRecords
            If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then
                lnkChanges.AddLast(oRecord)
            End If
        Next oRecord

        Return Await BulkMergeAsync(atRecords:=lnkChanges.ToArray,
                                    blnInsert:=True,
                                    blnUpdate:=True,
                                    blnDelete:=False,
                                    scConnection:=scConnection,
                                    stTransaction:=stTransaction)
    End Function

    'Make sure only records in the collection exist in the database.
    Public Shared Async Function SyncAsync(ByVal lstRecords As List(Of DbPcsEmailTemplate),
                                           ByVal scConnection As SqlClient.SqlConnection,
                                           Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of Changes)
        ' Passes the whole list with deletes on, so every table row whose key is absent from the
        ' list is deleted.
        Return Await BulkMergeAsync(atRecords:=lstRecords.ToArray,
                                    blnInsert:=True,
                                    blnUpdate:=True,
                                    blnDelete:=True,
                                    scConnection:=scConnection,
                                    stTransaction:=stTransaction)
    End Function

    'Delete all records in the collection from the database.
    Public Shared Async Function DeleteAsync(ByVal lstRecords As List(Of DbPcsEmailTemplate),
                                             ByVal scConnection As SqlClient.SqlConnection,
                                             Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of Integer)
        ' Sends every record's key, whatever its flags, and returns the server's count of deleted
        ' rows.
        Return Await BulkDeleteAsync(atRecords:=lstRecords.ToArray,
                                     scConnection:=scConnection,
                                     stTransaction:=stTransaction)
    End Function

    'Merges the list of records with the database.
    Protected Shared Async Function BulkMergeAsync(ByVal atRecords As DbPcsEmailTemplate(),
                                                   ByVal blnInsert As Boolean,
                                                   ByVal blnUpdate As Boolean,
                                                   ByVal blnDelete As Boolean,
                                                   ByVal scConnection As SqlClient.SqlConnection,
                                                   ByVal stTransaction As SqlClient.SqlTransaction) As Task(Of Changes)
        Dim udtChanges As Changes
        Dim oError As Exception = Nothing

        ' Created before the Try, as in BulkMerge, so a failed CREATE goes straight to the caller
        ' with nothing to drop.
        Await CreateMergeSourceTempTableAsync(scConnection:=scConnection, stTransaction:=stTransaction)

        Try
            ' The steps are the same as in BulkMerge: upload, then MERGE, then counting, with each
            ' step awaited before the next one starts.
            Await UploadMergeRecordsToTempAsync(atRecords:=atRecords, scConnection:=scConnection, stTransaction:=stTransaction)

            Using scMerge As SqlClient.SqlCommand = CreateBulkMerge(blnInsert:=blnInsert,
                                                                    blnUpdate:=blnUpdate,
                                                                    blnDelete:=blnDelete,
                                                                    astrPartitionFields:=Nothing,
                                                                    scConnection:=scConnection,
                                                                    stTransaction:=stTransaction)
                udtChanges = Await ProcessMergeAsync(atRecords:=atRecords, scMerge:=scMerge, scConnection:=scConnection, stTransaction:=stTransaction)
            End Using
        Catch ex As Exception
            oError = ex
        Finally
            'Drop the temp table unless a transaction is used and an error occurred.
            If oError Is Nothing OrElse stTransaction Is Nothing Then
                Call DropSourceTempTable(scConnection:=scConnection, stTransaction:=stTransaction)
            End If
        End Try

        ' Rethrown only after the Finally block has run, so the records keep their flags when the
        ' merge fails.
        If oError IsNot Nothing Then Throw oError

        'Mark all records as clean.
        For Each oRecord As DbPcsEmailTemplate In atRecords
            ' Every record passed in is marked clean, including any the MERGE left untouched.
            oRecord.m_blnIsNew = False
            oRecord.m_blnIsDirty = False
        Next oRecord

        Return udtChanges
    End Function

    'Deletes the list of records from the database.
    Protected Shared Async Function BulkDeleteAsync(ByVal atRecords As DbPcsEmailTemplate(),
                                                    ByVal scConnection As SqlClient.SqlConnection,
                                                    ByVal stTransaction As SqlClient.SqlTransaction) As Task(Of Integer)
        Dim intDeleted As Integer
        Dim oError As Exception = Nothing

        ' Uses the single-column delete layout of #Source, as BulkDelete does.
        Await CreateDeleteSourceTempTableAsync(scConnection:=scConnection, stTransaction:=stTransaction)

        Try
            Using dtChanges As DataTable = CreateBulkDeleteTable()
                For Each oRecord As DbPcsEmailTemplate In atRecords
                    Dim drRow As DataRow = dtChanges.NewRow
                    oRecord.SetRowDelete(drRow)
                    dtChanges.Rows.Add(drRow)
                Next oRecord

                Using sbcCopy As SqlClient.SqlBulkCopy = New SqlClient.SqlBulkCopy(connection:=scConnection,
                                                                                   copyOptions:=SqlClient.SqlBulkCopyOptions.Default,
                                                                                   externalTransaction:=stTransaction)
                    sbcCopy.DestinationTableName = "#Source"

                    For Each oColumn As DataColumn In dtChanges.Columns
                        sbcCopy.ColumnMappings.Add(New SqlClient.SqlBulkCopyColumnMapping(oColumn.ColumnName, oColumn.ColumnName))
                    Next oColumn

                    ' The upload is awaited before the DELETE is built, so the join sees every ID.
                    Await sbcCopy.WriteToServerAsync(dtChanges)
                End Using
            End Using

            Using scCommand As SqlClient.SqlCommand = CreateBulkDelete(scConnection:=scConnection, stTransaction:=stTransaction)
                ' Returns the number of table rows deleted. A repeated ID removes its row only
                ' once.
                intDeleted = Await scCommand.ExecuteNonQueryAsync
            End Using
        Catch ex As Exception
            oError = ex
        Finally
            'Drop the temp table unless a transaction is used and an error occurred.
            If oError Is Nothing OrElse stTransaction Is Nothing Then
                Call DropSourceTempTable(scConnection:=scConnection, stTransaction:=stTransaction)
            End If
        End Try

        If oError IsNot Nothing Then Throw oError

        Return intDeleted
    End Function

    'Parses the results of the bulk merge and returns the number of changes.
    Protected Shared Async Function ProcessMergeAsync(ByVal atRecords As DbPcsEmailTemplate(),
                                                      ByVal scMerge As SqlClient.SqlCommand,
                                                      ByVal scConnection As SqlClient.SqlConnection,
                                                      ByVal stTransaction As SqlClient.SqlTransaction) As Task(Of Changes)
        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer

        ' The reader carries the @Output rows produced by the MERGE batch.
        Using srReader As SqlClient.SqlDataReader = Await scMerge.ExecuteReaderAsync
            Try
                'Read the action from the result of the merge.
                Do While Await srReader.ReadAsync
                    ' Lowering the $action text lets the Case labels match. Any other value is
                    ' ignored.
                    Select Case CStr(srReader(0)).ToLowerInvariant
                        Case "insert"
                            intInserted += 1
                        Case "update"
                            intUpdated += 1
                        Case "delete"
                            intDeleted += 1
                    End Select
                Loop
            Finally
                srReader.Close()
            End Try
        End Using

        ' Total is derived inside the Changes constructor from the three counts.
        Return New Changes(intInserted, intUpdated, intDeleted)
    End Function

    'Inserts the list of records into the temp table.
    Protected Shared Async Function UploadMergeRecordsToTempAsync(ByVal atRecords As DbPcsEmailTemplate(),
                                                                  ByVal scConnection As SqlClient.SqlConnection,
                                                                  ByVal stTransaction As SqlClient.SqlTransaction) As Task
        ' Builds the same five-column DataTable as UploadMergeRecordsToTemp, in the order of
        ' atRecords.
        Using dtChanges As DataTable = CreateBulkMergeTable()
            For Each oRecord As DbPcsEmailTemplate In atRecords
                Dim drRow As DataRow = dtChanges.NewRow
                oRecord.SetRowMerge(drRow)
                dtChanges.Rows.Add(drRow)
            Next oRecord

            Using sbcCopy As SqlClient.SqlBulkCopy = New SqlClient.SqlBulkCopy(connection:=scConnection,
                                                                               copyOptions:=SqlClient.SqlBulkCopyOptions.Default,
                                                                               externalTransaction:=stTransaction)
                sbcCopy.DestinationTableName = "#Source"

                For Each oColumn As DataColumn In dtChanges.Columns
                    sbcCopy.ColumnMappings.Add(New SqlClient.SqlBulkCopyColumnMapping(oColumn.ColumnName, oColumn.ColumnName))
                Next oColumn

                ' Mapping by name leaves __RecordIndex__ to the IDENTITY, just as in the
                ' synchronous upload.
                Await sbcCopy.WriteToServerAsync(dtChanges)
            End Using
        End Using
    End Function

    'Creates the temp table for the merge operation.
    Protected Shared Async Function CreateMergeSourceTempTableAsync(ByVal scConnection As SqlClient.SqlConnection,
                                                                    ByVal stTransaction As SqlClient.SqlTransaction) As Task
        ' The same DDL as CreateMergeSourceTempTable. Both must keep the __MODIFIED__ name and the
        ' column types in step with CreateBulkMergeTable.
        Dim strTempTable As String = "CREATE TABLE [#Source] ([EmailTemplateID] UNIQUEIDENTIFIER, [EmailTemplateName] VARCHAR(MAX), [EmailTemplateXslt] NVARCHAR(MAX), [EmailTemplateActive] BIT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"

        Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(cmdText:=strTempTable, connection:=scConnection, transaction:=stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    'Creates the temp table for the delete operation.
    Protected Shared Async Function CreateDeleteSourceTempTableAsync(ByVal scConnection As SqlClient.SqlConnection,
                                                                     ByVal stTransaction As SqlClient.SqlTransaction) As Task
        ' The same single-column layout as CreateDeleteSourceTempTable.
        Dim strTempTable As String = "CREATE TABLE [#Source] ([EmailTemplateID] UNIQUEIDENTIFIER)"

        Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(cmdText:=strTempTable, connection:=scConnection, transaction:=stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    'Drops the temp table for the merge or delete operation.
    Protected Shared Async Function DropSourceTempTableAsync(ByVal scConnection As SqlClient.SqlConnection,
                                                             ByVal stTransaction As SqlClient.SqlTransaction) As Task
        ' Drops #Source by its fixed name, and fails if none exists on the connection.
        Dim strTempTable As String = "DROP TABLE [#Source]"

        Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(cmdText:=strTempTable, connection:=scConnection, transaction:=stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    'Executes a command and returns its scalar result.
    Protected Shared Async Function LoadFromScalarAsync(ByVal scCommand As SqlClient.SqlCommand) As Task(Of Object)
        ' For COUNT(*) the awaited value is a boxed Integer, which GetCountAsync converts.
        Return Await scCommand.ExecuteScalarAsync
    End Function

    'Loads a record from a command.
    Protected Shared Async Function LoadFromCommandAsync(ByVal scCommand As SqlClient.SqlCommand) As Task(Of DbPcsEmailTemplate)
        Dim oEmailTemplate As DbPcsEmailTemplate = Nothing

        Using srReader As SqlClient.SqlDataReader = Await scCommand.ExecuteReaderAsync
            Try
                ' Reads at most one row with the positional constructor. No row gives Nothing.
                If Await srReader.ReadAsync Then oEmailTemplate = New DbPcsEmailTemplate(srReader)
            Finally
                srReader.Close()
            End Try
        End Using

        Return oEmailTemplate
    End Function

    'Loads all records from a command into a list.
    Protected Shared Async Function LoadFromCommandListAsync(ByVal scCommand As SqlClient.SqlCommand) As Task(Of List(Of DbPcsEmailTemplate))
        Dim lstEmailTemplates As List(Of DbPcsEmailTemplate) = New List(Of DbPcsEmailTemplate)

        Using srReader As SqlClient.SqlDataReader = Await scCommand.ExecuteReaderAsync
            Try
                ' Each row read becomes a record that is neither new nor dirty, added in the order
                ' the server returns.
                Do While Await srReader.ReadAsync
                    lstEmailTemplates.Add(New DbPcsEmailTemplate(srReader))
                Loop
            Finally
                srReader.Close()
            End Try
        End Using

        ' An empty result gives an empty list, not Nothing.
        Return lstEmailTemplates
    End Function

#End Region 'Async Methods

End Class

#End Region 'EmailTemplates
