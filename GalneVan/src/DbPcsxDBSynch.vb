' Maps rows of the xDBSynch table to objects whose setters track changes and raise
' PropertyChanged, and moves them to and from SQL Server. Single records are read through a data
' reader, then written with Save and Delete, which choose INSERT, UPDATE or nothing from the
' shared new and dirty flags. List operations instead stage rows in a session temp table named
' #Source by bulk copy, run one MERGE or joined DELETE against it, and drop the table; these steps
' must run in that order on the same connection and transaction. Each public operation has an
' Async twin following the same path.
Option Strict On
Option Explicit On

#Region "Imports"
Imports System.Data.SqlClient
#End Region

''' <summary>
''' Each instance holds one xDBSynch row plus two private flags, m_blnIsNew and m_blnIsDirty, that
''' Save, Delete and the bulk methods read and reset.
''' </summary>
Public Class DbPcsxDBSynch
    Implements System.ComponentModel.INotifyPropertyChanged

#Region "Constants"
    ''' <summary>
    ''' Command timeout in seconds applied to every SqlCommand this class builds, including the temp
    ''' table creation and drop commands.
    ''' </summary>
    Public Const SQLTIMEOUT As Integer = 30
#End Region

#Region "Shared Fields"
    ''' <summary>
    ''' Name of the staging column that carries each record's dirty flag. It is used as the
    ''' DataTable column name and in the MERGE update condition, so it must equal the [__MODIFIED__]
    ''' column that the temp table script writes literally.
    ''' </summary>
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"
#End Region

#Region "Public Events"
    Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
#End Region

#Region "Private Fields"
    ''' <summary>
    ''' Primary key value, matched against [DBSynchID] by LoadByID, Delete and both bulk operations.
    ''' </summary>
    Private m_gDBSynchID As System.Guid
    Private m_strDBSynchSiteName As String
    Private m_strDBSynchURL As String
    Private m_blnDBSynchIsClient As System.Nullable(Of Boolean)
    Private m_blnDBSynchIsActive As System.Nullable(Of Boolean)
    Private m_strDBSynchPassword As String
    Private m_blnDBSynchIsPallet As System.Nullable(Of Boolean)
    Private m_strDBSynchSupplierCode As String
    Private m_lngDBSynchLastPalletRowVersion As System.Nullable(Of Long)
    Private m_blnDBSynchIsRemote As System.Nullable(Of Boolean)
    ''' <summary>
    ''' True from the public constructor until a successful insert or bulk merge; while it is set,
    ''' Save inserts and Delete sends nothing.
    ''' </summary>
    Private m_blnIsNew As Boolean
    ''' <summary>
    ''' Set by every setter except DBSynchID when the value changes, and cleared after a successful
    ''' save or merge. In bulk merges it becomes the __MODIFIED__ column that decides whether a
    ''' matched row is updated.
    ''' </summary>
    Private m_blnIsDirty As Boolean
#End Region

#Region "Public Fields"
    ''' <summary>
    ''' Bracketed column list in the same order as the positional reader constructor and the SELECT
    ''' built by CreateSelect, so position i here is column i there.
    ''' </summary>
    Public Shared ReadOnly EscapedSelectFields() As String = {"[DBSynchID]", "[DBSynchSiteName]", "[DBSynchURL]", "[DBSynchIsClient]", "[DBSynchIsActive]", "[DBSynchPassword]", "[DBSynchIsPallet]", "[DBSynchSupplierCode]", "[DBSynchLastPalletRowVersion]", "[DBSynchIsRemote]"}
#End Region

#Region "Properties"
    Public Property DBSynchID As System.Guid
        Get
            Return m_gDBSynchID
        End Get
        Set(ByVal value As System.Guid)
            ' Object.Equals compares the boxed values, so assigning the current value again raises
            ' no event. Changing the key does not set the dirty flag, so on an existing record
            ' Save issues no UPDATE for a key change alone, and any later UPDATE targets the new
            ' key.
            If Not Object.Equals(m_gDBSynchID, value) Then
                ' Store new value.
                m_gDBSynchID = value

                ' Property changed.
                RaisePropertyChanged("DBSynchID")
            End If
        End Set
    End Property

    Public Property DBSynchSiteName As String
        Get
            Return m_strDBSynchSiteName
        End Get
        Set(ByVal value As String)
            ' Object.Equals treats two Nothing strings as equal and compares text ordinally and
            ' case-sensitively, so changing "a" to "A" marks the record dirty and raises the
            ' event, while Nothing to Nothing does neither.
            If Not Object.Equals(m_strDBSynchSiteName, value) Then
                ' Store new value.
                m_strDBSynchSiteName = value
                m_blnIsDirty = True

                ' Property changed.
                RaisePropertyChanged("DBSynchSiteName")
            End If
        End Set
    End Property

    Public Property DBSynchURL As String
        Get
            Return m_strDBSynchURL
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(m_strDBSynchURL, value) Then
                ' Store new value.
                m_strDBSynchURL = value
                m_blnIsDirty = True

                ' Property changed.
                RaisePropertyChanged("DBSynchURL")
            End If
        End Set
    End Property

    Public Property DBSynchIsClient As System.Nullable(Of Boolean)
        Get
            Return m_blnDBSynchIsClient
        End Get
        Set(ByVal value As System.Nullable(Of Boolean))
            ' Boxing an empty Nullable(Of Boolean) gives Nothing, so Nothing to Nothing is no
            ' change, while Nothing to False counts as a change and marks the record dirty.
            If Not Object.Equals(m_blnDBSynchIsClient, value) Then
                ' Store new value.
                m_blnDBSynchIsClient = value
                m_blnIsDirty = True

                ' Property changed.
                RaisePropertyChanged("DBSynchIsClient")
            End If
        End Set
    End Property

    Public Property DBSynchIsActive As System.Nullable(Of Boolean)
        Get
            Return m_blnDBSynchIsActive
        End Get
        Set(ByVal value As System.Nullable(Of Boolean))
            If Not Object.Equals(m_blnDBSynchIsActive, value) Then
                ' Store new value.
                m_blnDBSynchIsActive = value
                m_blnIsDirty = True

                ' Property changed.
                RaisePropertyChanged("DBSynchIsActive")
            End If
        End Set
    End Property

    Public Property DBSynchPassword As String
        Get
            Return m_strDBSynchPassword
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(m_strDBSynchPassword, value) Then
                ' Store new value.
                m_strDBSynchPassword = value
                m_blnIsDirty = True

                ' Property changed.
                RaisePropertyChanged("DBSynchPassword")
            End If
        End Set
    End Property

    Public Property DBSynchIsPallet As System.Nullable(Of Boolean)
        Get
            Return m_blnDBSynchIsPallet
        End Get
        Set(ByVal value As System.Nullable(Of Boolean))
            If Not Object.Equals(m_blnDBSynchIsPallet, value) Then
                ' Store new value.
                m_blnDBSynchIsPallet = value
                m_blnIsDirty = True

                ' Property changed.
                RaisePropertyChanged("DBSynchIsPallet")
            End If
        End Set
    End Property

    Public Property DBSynchSupplierCode As String
        Get
            Return m_strDBSynchSupplierCode
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(m_strDBSynchSupplierCode, value) Then
                ' Store new value.
                m_strDBSynchSupplierCode = value
                m_blnIsDirty = True

                ' Property changed.
                RaisePropertyChanged("DBSynchSupplierCode")
            End If
        End Set
    End Property

    Public Property DBSynchLastPalletRowVersion As System.Nullable(Of Long)
        Get
            Return m_lngDBSynchLastPalletRowVersion
        End Get
        Set(ByVal value As System.Nullable(Of Long))
            If Not Object.Equals(m_lngDBSynchLastPalletRowVersion, value) Then
                ' Store new value.
                m_lngDBSynchLastPalletRowVersion = value
                ' Any tracked change, here or in the other setters, makes the next Save send a
                ' full UPDATE of all nine non-key columns, not just this one.
                m_blnIsDirty = True

                ' Property changed.
                RaisePropertyChanged("DBSynchLastPalletRowVersion")
            End If
        End Set
    End Property

    Public Property DBSynchIsRemote As System.Nullable(Of Boolean)
        Get
            Return m_blnDBSynchIsRemote
        End Get
        Set(ByVal value As System.Nullable(Of Boolean))
            If Not Object.Equals(m_blnDBSynchIsRemote, value) Then
                ' Store new value.
                m_blnDBSynchIsRemote = value
                m_blnIsDirty = True

                ' Property changed.
                RaisePropertyChanged("DBSynchIsRemote")
            End If
        End Set
    End Property
#End Region

#Region "Constructors"
    ''' <summary>
    ''' New records get a fresh random key up front, so the key is known before insertion. The dirty
    ''' flag stays False because the new flag alone drives the insert.
    ''' </summary>
    Public Sub New()
        ' Set default values.
        m_gDBSynchID = System.Guid.NewGuid()

        ' Mark as a new record.
        m_blnIsNew = True
    End Sub

    ''' <summary>
    ''' Reads columns strictly by position 0 to 9, so the reader must return them in the
    ''' CreateSelect order. Each nullable column maps DBNull to Nothing, but column 0 is cast
    ''' directly, so a NULL key throws. Records built this way are neither new nor dirty.
    ''' </summary>
    Protected Sub New(ByVal drReader As SqlClient.SqlDataReader)
        ' Read column values.
        m_gDBSynchID = CType(drReader.Item(0), System.Guid)
        m_strDBSynchSiteName = CType(If(drReader.IsDBNull(1), Nothing, drReader.Item(1)), String)
        m_strDBSynchURL = CType(If(drReader.IsDBNull(2), Nothing, drReader.Item(2)), String)
        m_blnDBSynchIsClient = If(Not drReader.IsDBNull(3), CType(drReader.Item(3), Boolean), CType(Nothing, System.Nullable(Of Boolean)))
        m_blnDBSynchIsActive = If(Not drReader.IsDBNull(4), CType(drReader.Item(4), Boolean), CType(Nothing, System.Nullable(Of Boolean)))
        m_strDBSynchPassword = CType(If(drReader.IsDBNull(5), Nothing, drReader.Item(5)), String)
        m_blnDBSynchIsPallet = If(Not drReader.IsDBNull(6), CType(drReader.Item(6), Boolean), CType(Nothing, System.Nullable(Of Boolean)))
        m_strDBSynchSupplierCode = CType(If(drReader.IsDBNull(7), Nothing, drReader.Item(7)), String)
        m_lngDBSynchLastPalletRowVersion = If(Not drReader.IsDBNull(8), CType(drReader.Item(8), Long), CType(Nothing, System.Nullable(Of Long)))
        m_blnDBSynchIsRemote = If(Not drReader.IsDBNull(9), CType(drReader.Item(9), Boolean), CType(Nothing, System.Nullable(Of Boolean)))
    End Sub

    ''' <summary>
    ''' Reads by the positions resolved in Ordinals, so the query may return columns in any order,
    ''' with a prefix, or only some of them. A column whose position is -1 is skipped and its field
    ''' keeps its default: Guid.Empty for the key, Nothing for the rest. Both flags stay False, so
    ''' Save writes nothing until a setter changes a value.
    ''' </summary>
    Public Sub New(ByVal drReader As SqlClient.SqlDataReader, ByVal oOrdinals As Ordinals)
        If oOrdinals.FieldDBSynchID > -1 Then m_gDBSynchID = CType(drReader.Item(oOrdinals.FieldDBSynchID), System.Guid)
        If oOrdinals.FieldDBSynchSiteName > -1 Then m_strDBSynchSiteName = CType(If(drReader.IsDBNull(oOrdinals.FieldDBSynchSiteName), Nothing, drReader.Item(oOrdinals.FieldDBSynchSiteName)), String)
        If oOrdinals.FieldDBSynchURL > -1 Then m_strDBSynchURL = CType(If(drReader.IsDBNull(oOrdinals.FieldDBSynchURL), Nothing, drReader.Item(oOrdinals.FieldDBSynchURL)), String)
        If oOrdinals.FieldDBSynchIsClient > -1 Then m_blnDBSynchIsClient = If(Not drReader.IsDBNull(oOrdinals.FieldDBSynchIsClient), CType(drReader.Item(oOrdinals.FieldDBSynchIsClient), Boolean), CType(Nothing, System.Nullable(Of Boolean)))
        If oOrdinals.FieldDBSynchIsActive > -1 Then m_blnDBSynchIsActive = If(Not drReader.IsDBNull(oOrdinals.FieldDBSynchIsActive), CType(drReader.Item(oOrdinals.FieldDBSynchIsActive), Boolean), CType(Nothing, System.Nullable(Of Boolean)))
        If oOrdinals.FieldDBSynchPassword > -1 Then m_strDBSynchPassword = CType(If(drReader.IsDBNull(oOrdinals.FieldDBSynchPassword), Nothing, drReader.Item(oOrdinals.FieldDBSynchPassword)), String)
        If oOrdinals.FieldDBSynchIsPallet > -1 Then m_blnDBSynchIsPallet = If(Not drReader.IsDBNull(oOrdinals.FieldDBSynchIsPallet), CType(drReader.Item(oOrdinals.FieldDBSynchIsPallet), Boolean), CType(Nothing, System.Nullable(Of Boolean)))
        If oOrdinals.FieldDBSynchSupplierCode > -1 Then m_strDBSynchSupplierCode = CType(If(drReader.IsDBNull(oOrdinals.FieldDBSynchSupplierCode), Nothing, drReader.Item(oOrdinals.FieldDBSynchSupplierCode)), String)
        If oOrdinals.FieldDBSynchLastPalletRowVersion > -1 Then m_lngDBSynchLastPalletRowVersion = If(Not drReader.IsDBNull(oOrdinals.FieldDBSynchLastPalletRowVersion), CType(drReader.Item(oOrdinals.FieldDBSynchLastPalletRowVersion), Long), CType(Nothing, System.Nullable(Of Long)))
        If oOrdinals.FieldDBSynchIsRemote > -1 Then m_blnDBSynchIsRemote = If(Not drReader.IsDBNull(oOrdinals.FieldDBSynchIsRemote), CType(drReader.Item(oOrdinals.FieldDBSynchIsRemote), Boolean), CType(Nothing, System.Nullable(Of Boolean)))
    End Sub
#End Region

#Region "Protected Methods"
    ''' <summary>
    ''' Called by the setters only after the new value is stored, so handlers that read the property
    ''' see the new value.
    ''' </summary>
    Protected Sub RaisePropertyChanged(ByVal strPropertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(strPropertyName))
    End Sub

    ''' <summary>
    ''' Fills parameters by index, so the order must match the Parameters.Add calls in CreateInsert.
    ''' Nothing strings and empty nullables become DBNull.Value rather than Nothing, which SqlClient
    ''' would treat as an unsupplied parameter.
    ''' </summary>
    Protected Sub SetParamsInsert(ByVal scCommand As SqlClient.SqlCommand)
        scCommand.Parameters(0).Value = m_gDBSynchID
        scCommand.Parameters(1).Value = If(m_strDBSynchSiteName Is Nothing, DBNull.Value, CObj(m_strDBSynchSiteName))
        scCommand.Parameters(2).Value = If(m_strDBSynchURL Is Nothing, DBNull.Value, CObj(m_strDBSynchURL))
        scCommand.Parameters(3).Value = If(m_blnDBSynchIsClient.HasValue, CObj(m_blnDBSynchIsClient.Value), DBNull.Value)
        scCommand.Parameters(4).Value = If(m_blnDBSynchIsActive.HasValue, CObj(m_blnDBSynchIsActive.Value), DBNull.Value)
        scCommand.Parameters(5).Value = If(m_strDBSynchPassword Is Nothing, DBNull.Value, CObj(m_strDBSynchPassword))
        scCommand.Parameters(6).Value = If(m_blnDBSynchIsPallet.HasValue, CObj(m_blnDBSynchIsPallet.Value), DBNull.Value)
        scCommand.Parameters(7).Value = If(m_strDBSynchSupplierCode Is Nothing, DBNull.Value, CObj(m_strDBSynchSupplierCode))
        scCommand.Parameters(8).Value = If(m_lngDBSynchLastPalletRowVersion.HasValue, CObj(m_lngDBSynchLastPalletRowVersion.Value), DBNull.Value)
        scCommand.Parameters(9).Value = If(m_blnDBSynchIsRemote.HasValue, CObj(m_blnDBSynchIsRemote.Value), DBNull.Value)
    End Sub

    Protected Sub SetParamsUpdate(ByVal scCommand As SqlClient.SqlCommand)
        scCommand.Parameters(0).Value = m_gDBSynchID
        scCommand.Parameters(1).Value = If(m_strDBSynchSiteName Is Nothing, DBNull.Value, CObj(m_strDBSynchSiteName))
        scCommand.Parameters(2).Value = If(m_strDBSynchURL Is Nothing, DBNull.Value, CObj(m_strDBSynchURL))
        scCommand.Parameters(3).Value = If(m_blnDBSynchIsClient.HasValue, CObj(m_blnDBSynchIsClient.Value), DBNull.Value)
        scCommand.Parameters(4).Value = If(m_blnDBSynchIsActive.HasValue, CObj(m_blnDBSynchIsActive.Value), DBNull.Value)
        scCommand.Parameters(5).Value = If(m_strDBSynchPassword Is Nothing, DBNull.Value, CObj(m_strDBSynchPassword))
        scCommand.Parameters(6).Value = If(m_blnDBSynchIsPallet.HasValue, CObj(m_blnDBSynchIsPallet.Value), DBNull.Value)
        scCommand.Parameters(7).Value = If(m_strDBSynchSupplierCode Is Nothing, DBNull.Value, CObj(m_strDBSynchSupplierCode))
        scCommand.Parameters(8).Value = If(m_lngDBSynchLastPalletRowVersion.HasValue, CObj(m_lngDBSynchLastPalletRowVersion.Value), DBNull.Value)
        scCommand.Parameters(9).Value = If(m_blnDBSynchIsRemote.HasValue, CObj(m_blnDBSynchIsRemote.Value), DBNull.Value)
    End Sub

    ''' <summary>
    ''' Only the key is needed, since CreateDelete adds a single parameter at index 0.
    ''' </summary>
    Protected Sub SetParamsDelete(ByVal scCommand As SqlClient.SqlCommand)
        scCommand.Parameters(0).Value = m_gDBSynchID
    End Sub

    ''' <summary>
    ''' Writes a staging row in the column order of CreateBulkMergeTable. Index 10 is the
    ''' __MODIFIED__ flag, which the MERGE uses to decide whether a matched row is updated; a record
    ''' loaded and left untouched writes False there.
    ''' </summary>
    Protected Sub SetRowMerge(ByVal drRow As DataRow)
        drRow.Item(0) = m_gDBSynchID
        drRow.Item(1) = If(m_strDBSynchSiteName Is Nothing, DBNull.Value, CObj(m_strDBSynchSiteName))
        drRow.Item(2) = If(m_strDBSynchURL Is Nothing, DBNull.Value, CObj(m_strDBSynchURL))
        drRow.Item(3) = If(m_blnDBSynchIsClient.HasValue, CObj(m_blnDBSynchIsClient.Value), DBNull.Value)
        drRow.Item(4) = If(m_blnDBSynchIsActive.HasValue, CObj(m_blnDBSynchIsActive.Value), DBNull.Value)
        drRow.Item(5) = If(m_strDBSynchPassword Is Nothing, DBNull.Value, CObj(m_strDBSynchPassword))
        drRow.Item(6) = If(m_blnDBSynchIsPallet.HasValue, CObj(m_blnDBSynchIsPallet.Value), DBNull.Value)
        drRow.Item(7) = If(m_strDBSynchSupplierCode Is Nothing, DBNull.Value, CObj(m_strDBSynchSupplierCode))
        drRow.Item(8) = If(m_lngDBSynchLastPalletRowVersion.HasValue, CObj(m_lngDBSynchLastPalletRowVersion.Value), DBNull.Value)
        drRow.Item(9) = If(m_blnDBSynchIsRemote.HasValue, CObj(m_blnDBSynchIsRemote.Value), DBNull.Value)
        drRow.Item(10) = m_blnIsDirty
    End Sub

    ''' <summary>
    ''' The delete staging row holds only the key, matching the single column of
    ''' CreateBulkDeleteTable.
    ''' </summary>
    Protected Sub SetRowDelete(ByVal drRow As DataRow)
        drRow.Item(0) = m_gDBSynchID
    End Sub
#End Region

#Region "Public Shared Methods"
    ''' <summary>
    ''' Counts every row in xDBSynch with no filter; COUNT(*) returns an int, so CInt only unboxes
    ''' it, and an empty table gives 0.
    ''' </summary>
    Public Shared Function GetCount(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Integer
        Using oCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return CInt(LoadFromScalar(oCommand))
        End Using
    End Function

    ''' <summary>
    ''' Unfiltered and unsorted, so row order is whatever the server returns; an empty table yields
    ''' an empty list, not Nothing.
    ''' </summary>
    Public Shared Function LoadAll(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As List(Of DbPcsxDBSynch)
        Using oCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(oCommand)
        End Using
    End Function

    ''' <summary>
    ''' Returns Nothing when no row has the key. The key travels as a typed parameter, not as text
    ''' spliced into the SQL.
    ''' </summary>
    Public Shared Function LoadByID(ByVal gDBSynchID As System.Guid, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As DbPcsxDBSynch
        Using oCommand As SqlCommand = CreateSelect(New String() {"[DBSynchID] = @DBSynchID"}, New SqlParameter() {CreateParam("@DBSynchID", SqlDbType.UniqueIdentifier, gDBSynchID)}, Nothing, scConnection, stTransaction)
            Return LoadFromCommand(oCommand)
        End Using
    End Function

    ''' <summary>
    ''' Picks the statement from the flags: new records are inserted, existing dirty ones updated,
    ''' and clean existing ones skipped with no round trip. Flags are cleared only after
    ''' ExecuteNonQuery returns, so if it throws they stay set and a retry repeats the same
    ''' statement. The UPDATE's row count is not checked, so updating a key absent from the table
    ''' changes nothing and still clears the flags.
    ''' </summary>
    Public Sub Save(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)
        If m_blnIsNew Then
            ' Insert the record.
            Using oCommand As SqlCommand = CreateInsert(scConnection, stTransaction)
                ' Set command parameter values.
                SetParamsInsert(oCommand)

                ' Execute the command to insert the record.
                oCommand.ExecuteNonQuery()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        ElseIf m_blnIsDirty Then
            ' Update the record.
            Using oCommand As SqlCommand = CreateUpdate(scConnection, stTransaction)
                ' Set command parameter values.
                SetParamsUpdate(oCommand)

                ' Execute the command to update the record.
                oCommand.ExecuteNonQuery()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        End If
    End Sub

    ''' <summary>
    ''' A new record has never been written, so there is nothing to delete and no command is sent.
    ''' The flags are left unchanged after deleting.
    ''' </summary>
    Public Sub Delete(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)
        If Not m_blnIsNew Then
            ' Delete the record.
            Using oCommand As SqlCommand = CreateDelete(scConnection, stTransaction)
                ' Set command parameter values.
                SetParamsDelete(oCommand)

                ' Execute the command to delete the record.
                oCommand.ExecuteNonQuery()
            End Using
        End If
    End Sub


    ''' <summary>
    ''' Stages only records that are new or dirty, then merges with delete off, so table rows
    ''' missing from the list are kept. Example: of three loaded records where one was edited, plus
    ''' one created, two rows are staged and the result counts one insert and one update.
    ''' </summary>
    Public Shared Function Save(ByVal lstRecords As List(Of DbPcsxDBSynch), _
                                ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Changes
        Dim agenRecords As New LinkedList(Of DbPcsxDBSynch)()
        For Each genRecord As DbPcsxDBSynch In lstRecords
            If genRecord.m_blnIsNew OrElse genRecord.m_blnIsDirty Then agenRecords.AddLast(genRecord)
        Next
        ' After a successful merge, BulkMerge clears the flags of the records sent; clean records
        ' filtered out here were already clean.
        Return BulkMerge(agenRecords.ToArray(), True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Treats the list as the whole content of the table: every record is staged, matched rows
    ''' flagged modified are updated, unmatched records inserted, and table rows with no match in
    ''' the list deleted. Example: table holds A, B, C; list holds edited A, untouched B and new D;
    ''' A is updated, B left alone, C deleted, D inserted, giving Changes(1, 1, 1) with Total 3. An
    ''' empty list deletes every row.
    ''' </summary>
    Public Shared Function Sync(ByVal lstRecords As List(Of DbPcsxDBSynch), _
                                ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Changes
        Return BulkMerge(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Deletes by key every table row matching a record in the list, whatever the records' flags,
    ''' and returns the server's affected row count; keys not in the table add nothing to it.
    ''' </summary>
    Public Shared Function Delete(ByVal lstRecords As List(Of DbPcsxDBSynch), _
                                ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Integer
        Return BulkDelete(lstRecords.ToArray(), scConnection, stTransaction)
    End Function
#End Region

#Region "Protected Shared Methods"
    ''' <summary>
    ''' Runs create, upload, merge and drop in that order on one connection, since #Source is a
    ''' local temp table visible only to that session. Any exception is captured so cleanup can run
    ''' first, then rethrown. Record flags are reset only when everything succeeded, so after a
    ''' failure the records still show which ones need saving.
    ''' </summary>
    Protected Shared Function BulkMerge(ByVal atRecords() As DbPcsxDBSynch, ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Changes
        ' Create the source temp table.
        Dim oChanges As Changes
        Dim oException As Exception = Nothing
        ' Created outside the Try: if creation fails there is no table to drop, and the exception
        ' propagates directly.
        CreateMergeSourceTempTable(scConnection, stTransaction)
        Try
            ' Upload the merge objects.
            UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)

            ' Execute the bulk merge.
            Using oCommand As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                oChanges = ProcessMerge(atRecords, oCommand, scConnection, stTransaction)
            End Using
        Catch oEx As Exception
            oException = oEx
        Finally
            ' Drop the temp table.
            If oException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try
        ' Rethrown only after the Finally has run, so on the no-transaction path the temp table is
        ' already gone.
        If oException IsNot Nothing Then Throw oException

        ' Every record passed in is marked saved, including ones the merge matched but did not
        ' update because their flag was False.
        For Each oRecord In atRecords
            oRecord.m_blnIsNew = False
            oRecord.m_blnIsDirty = False
        Next

        Return oChanges
    End Function

    ''' <summary>
    ''' Same create, upload, execute, drop sequence as BulkMerge, but it stages only keys and runs a
    ''' joined DELETE whose affected row count is the return value.
    ''' </summary>
    Protected Shared Function BulkDelete(ByVal atRecords() As DbPcsxDBSynch, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Integer
        ' Create the source temp table.
        Dim oException As Exception = Nothing
        CreateDeleteSourceTempTable(scConnection, stTransaction)
        Try
            ' Upload the delete objects.
            Using oTable As DataTable = CreateBulkDeleteTable()
                ' Populate the table.
                For Each oRecord As DbPcsxDBSynch In atRecords
                    Dim oRow As DataRow = oTable.NewRow()
                    oRecord.SetRowDelete(oRow)
                    oTable.Rows.Add(oRow)
                Next

                ' Bulk copy to the temp table.
                Using oBulkCopy As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    ' Setup the bulk copy object.
                    oBulkCopy.DestinationTableName = "#Source"

                    ' Add column mappings.
                    For Each oColumn As DataColumn In oTable.Columns
                        ' Columns are mapped by name because the DataTable and #Source share
                        ' column names; with no explicit mappings, bulk copy would match columns
                        ' by position.
                        oBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(oColumn.ColumnName, oColumn.ColumnName))
                    Next

                    ' Upload.
                    oBulkCopy.WriteToServer(oTable)
                End Using
            End Using

            ' Execute the bulk delete.
            Using oCommand As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                ' Returning inside the Try still runs the Finally, so the temp table is dropped
                ' before the count reaches the caller.
                Return oCommand.ExecuteNonQuery()
            End Using
        Catch oEx As Exception
            oException = oEx
        Finally
            ' Drop the temp table.
            If oException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try

        ' Reached only after a captured exception, since the success path has already returned.
        If oException IsNot Nothing Then Throw oException
    End Function

    ''' <summary>
    ''' Executes the MERGE, whose final SELECT returns one row per affected target row with the
    ''' $action text in column 0, and tallies them. SQL Server reports INSERT, UPDATE or DELETE; the
    ''' text is lowercased before comparing and any other value is ignored. Column 1, the record
    ''' index, is not read. Example: rows INSERT, UPDATE, UPDATE give Changes(1, 2, 0).
    ''' </summary>
    Protected Shared Function ProcessMerge(ByVal atRecords() As DbPcsxDBSynch, ByVal scMerge As SqlCommand, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Changes
        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer

        Using drValues As SqlDataReader = scMerge.ExecuteReader()
            Try
                While drValues.Read()
                    Dim strAction As String = CType(drValues(0), String).ToLowerInvariant()
                    Select Case strAction
                        Case "insert"
                            intInserted += 1
                        Case "update"
                            intUpdated += 1
                        Case "delete"
                            intDeleted += 1
                    End Select
                End While
            Finally
                ' Closed in the Finally and disposed again by the Using; both run even if Read
                ' throws partway.
                drValues.Close()
            End Try
        End Using

        Return New Changes(intInserted, intUpdated, intDeleted)
    End Function

    ''' <summary>
    ''' Builds the whole staging table in memory, one row per record in array order, and pushes it
    ''' to #Source with one bulk copy. __RecordIndex__ is absent from the DataTable and its
    ''' mappings, so the server fills it from its identity seed 0, step 1.
    ''' </summary>
    Protected Shared Sub UploadMergeRecordsToTemp(ByVal atRecords() As DbPcsxDBSynch, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        Using oTable As DataTable = CreateBulkMergeTable()
            ' Populate the table.
            For Each oRecord As DbPcsxDBSynch In atRecords
                Dim oRow As DataRow = oTable.NewRow()
                oRecord.SetRowMerge(oRow)
                oTable.Rows.Add(oRow)
            Next

            ' Bulk copy to the temp table.
            Using oBulkCopy As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                ' Setup the bulk copy object.
                oBulkCopy.DestinationTableName = "#Source"

                ' Add column mappings.
                For Each oColumn As DataColumn In oTable.Columns
                    oBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(oColumn.ColumnName, oColumn.ColumnName))
                Next

                ' Upload.
                oBulkCopy.WriteToServer(oTable)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Staging layout for the MERGE: the ten entity columns with the same SQL types as the command
    ''' parameters, strings as NVARCHAR(MAX), an identity __RecordIndex__ that the MERGE outputs
    ''' with each action, and a NOT NULL __MODIFIED__ flag. Because of that constraint every staged
    ''' row must carry a Boolean, which SetRowMerge supplies from m_blnIsDirty.
    ''' </summary>
    Protected Shared Sub CreateMergeSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        ' Build command text.
        Dim strSQL As String = "CREATE TABLE [#Source] ([DBSynchID] UNIQUEIDENTIFIER, [DBSynchSiteName] NVARCHAR(MAX), [DBSynchURL] NVARCHAR(MAX), [DBSynchIsClient] BIT, [DBSynchIsActive] BIT, [DBSynchPassword] NVARCHAR(MAX), [DBSynchIsPallet] BIT, [DBSynchSupplierCode] NVARCHAR(MAX), [DBSynchLastPalletRowVersion] BIGINT, [DBSynchIsRemote] BIT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
        ' Create the command.
        Using oCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
            ' Set timeout.
            oCommand.CommandTimeout = SQLTIMEOUT

            ' Execute.
            oCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Delete staging needs only the key column. It reuses the name #Source, so a bulk merge and a
    ''' bulk delete cannot both hold the table on one connection at the same time.
    ''' </summary>
    Protected Shared Sub CreateDeleteSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        ' Build command text.
        Dim strSQL As String = "CREATE TABLE [#Source] ([DBSynchID] UNIQUEIDENTIFIER)"
        ' Create the command.
        Using oCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
            ' Set timeout.
            oCommand.CommandTimeout = SQLTIMEOUT

            ' Execute.
            oCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Drops #Source by name; both bulk paths call it for cleanup.
    ''' </summary>
    Protected Shared Sub DropSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        ' Build command text.
        Dim strSQL As String = "DROP TABLE [#Source]"
        ' Create the command.
        Using oCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
            ' Set timeout.
            oCommand.CommandTimeout = SQLTIMEOUT

            ' Execute.
            oCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Column names must equal the #Source column names for the name-based mappings, and the order
    ''' must match the indexes SetRowMerge writes; the last column takes its name from
    ''' BULK_MERGE_MODIFIED_FLAG_FIELD.
    ''' </summary>
    Protected Shared Function CreateBulkMergeTable() As DataTable
        Dim oTable As DataTable = New DataTable("xDBSynch")

        ' Add columns.
        With oTable.Columns
            .Add("DBSynchID", GetType(Guid))
            .Add("DBSynchSiteName", GetType(String))
            .Add("DBSynchURL", GetType(String))
            .Add("DBSynchIsClient", GetType(Boolean))
            .Add("DBSynchIsActive", GetType(Boolean))
            .Add("DBSynchPassword", GetType(String))
            .Add("DBSynchIsPallet", GetType(Boolean))
            .Add("DBSynchSupplierCode", GetType(String))
            .Add("DBSynchLastPalletRowVersion", GetType(Long))
            .Add("DBSynchIsRemote", GetType(Boolean))
            .Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        End With

        Return oTable
    End Function

    ''' <summary>
    ''' One-column table matching CreateDeleteSourceTempTable and SetRowDelete.
    ''' </summary>
    Protected Shared Function CreateBulkDeleteTable() As DataTable
        Dim oTable As DataTable = New DataTable("xDBSynch")

        ' Add columns.
        With oTable.Columns
            .Add("DBSynchID", GetType(Guid))
        End With

        Return oTable
    End Function

    ''' <summary>
    ''' Returns the first column of the first row, or Nothing if the query yields no rows.
    ''' </summary>
    Protected Shared Function LoadFromScalar(ByVal scCommand As SqlClient.SqlCommand) As Object
        Return scCommand.ExecuteScalar()
    End Function

    ''' <summary>
    ''' Reads at most one row; further rows are ignored and an empty result gives Nothing. Uses the
    ''' positional constructor, so the command must select columns in CreateSelect order.
    ''' </summary>
    Protected Shared Function LoadFromCommand(ByVal scCommand As SqlClient.SqlCommand) As DbPcsxDBSynch
        Dim genRecord As DbPcsxDBSynch = Nothing

        ' Execute the command.
        Using drReader As SqlClient.SqlDataReader = scCommand.ExecuteReader()
            Try
                ' Advance to the next record.
                If drReader.Read() Then
                    ' Load the record.
                    genRecord = New DbPcsxDBSynch(drReader)
                End If
            Finally
                ' Close the reader.
                drReader.Close()
            End Try
        End Using

        Return genRecord
    End Function

    ''' <summary>
    ''' Builds one record per row with the positional constructor; an empty result gives an empty
    ''' list.
    ''' </summary>
    Protected Shared Function LoadFromCommandList(ByVal scCommand As SqlClient.SqlCommand) As List(Of DbPcsxDBSynch)
        Dim lstRecords As New List(Of DbPcsxDBSynch)()

        ' Execute the command.
        Using drReader As SqlClient.SqlDataReader = scCommand.ExecuteReader()
            Try
                ' Advance to the next record.
                While drReader.Read()
                    ' Load the record.
                    lstRecords.Add(New DbPcsxDBSynch(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using

        Return lstRecords
    End Function

    ''' <summary>
    ''' Sets the value directly with no size given; the SqlDbType fixes how the value is sent.
    ''' </summary>
    Protected Shared Function CreateParam(ByVal strName As String, ByVal sdtType As SqlDbType, ByVal objValue As Object) As SqlParameter
        Dim pmParam As New SqlParameter(strName, sdtType)
        pmParam.Value = objValue
        Return pmParam
    End Function

    Protected Shared Function CreateCount(ByVal astrWhere() As String, ByVal aspParams() As SqlParameter, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        Dim strSQL As String = "SELECT COUNT(*)" & vbCrLf & _
         "FROM [xDBSynch]"

        If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then strSQL &= vbCrLf & _
         "WHERE (" & String.Join(")" & vbCrLf & "AND (", astrWhere) & ")"

        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

        ' Add timeout.
        scCommand.CommandTimeout = SQLTIMEOUT

        ' Add parameters.
        If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then scCommand.Parameters.AddRange(aspParams)

        Return scCommand
    End Function

    Protected Shared Function CreateSelect(ByVal astrWhere() As String, ByVal aspParams() As SqlClient.SqlParameter, ByVal astrSort() As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' A negative limit means no TOP clause; zero or more adds TOP (n), so 0 returns no rows and 5
    ''' at most five. WHERE fragments combine as in CreateCount, and sort terms are joined with
    ''' commas in the given order. The column list must stay in the order the positional constructor
    ''' reads.
    ''' </summary>
    Protected Shared Function CreateSelect(ByVal astrWhere() As String, ByVal aspParams() As SqlClient.SqlParameter, ByVal astrSort() As String, ByVal intLimit As Integer, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        Dim strSQL As String
        If intLimit < 0 Then
            strSQL = "SELECT "
        Else
            strSQL = "SELECT TOP (" & intLimit & ") "
        End If

        strSQL &= "[DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword], [DBSynchIsPallet], [DBSynchSupplierCode], [DBSynchLastPalletRowVersion], [DBSynchIsRemote]" & vbCrLf & _
         "FROM [xDBSynch]"

        If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then strSQL &= vbCrLf & _
         "WHERE (" & String.Join(")" & vbCrLf & "AND (", astrWhere) & ")"

        If astrSort IsNot Nothing AndAlso astrSort.Length > 0 Then strSQL &= vbCrLf & _
         "ORDER BY " & String.Join(", ", astrSort)

        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

        ' Add timeout.
        scCommand.CommandTimeout = SQLTIMEOUT

        ' Add parameters.
        If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then scCommand.Parameters.AddRange(aspParams)

        Return scCommand
    End Function

    ''' <summary>
    ''' Parameters are added in the same order SetParamsInsert fills them by index; adding, removing
    ''' or reordering one requires changing both.
    ''' </summary>
    Protected Shared Function CreateInsert(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        Dim strSQL As String = "INSERT INTO [xDBSynch] ([DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword], [DBSynchIsPallet], [DBSynchSupplierCode], [DBSynchLastPalletRowVersion], [DBSynchIsRemote])" & vbCrLf & _
         "VALUES (@DBSynchID, @DBSynchSiteName, @DBSynchURL, @DBSynchIsClient, @DBSynchIsActive, @DBSynchPassword, @DBSynchIsPallet, @DBSynchSupplierCode, @DBSynchLastPalletRowVersion, @DBSynchIsRemote)"

        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

        ' Add timeout.
        scCommand.CommandTimeout = SQLTIMEOUT

        ' Add parameters.
        scCommand.Parameters.Add("@DBSynchID", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@DBSynchSiteName", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@DBSynchURL", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@DBSynchIsClient", SqlDbType.Bit)
        scCommand.Parameters.Add("@DBSynchIsActive", SqlDbType.Bit)
        scCommand.Parameters.Add("@DBSynchPassword", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@DBSynchIsPallet", SqlDbType.Bit)
        scCommand.Parameters.Add("@DBSynchSupplierCode", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@DBSynchLastPalletRowVersion", SqlDbType.BigInt)
        scCommand.Parameters.Add("@DBSynchIsRemote", SqlDbType.Bit)

        Return scCommand
    End Function

    ''' <summary>
    ''' All nine non-key columns are overwritten from the record, whichever of them changed. The key
    ''' parameter is added first so it sits at index 0 for SetParamsUpdate.
    ''' </summary>
    Protected Shared Function CreateUpdate(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        Dim strSQL As String = "UPDATE [xDBSynch]" & vbCrLf & _
         "SET [DBSynchSiteName] = @DBSynchSiteName, [DBSynchURL] = @DBSynchURL, [DBSynchIsClient] = @DBSynchIsClient, [DBSynchIsActive] = @DBSynchIsActive, [DBSynchPassword] = @DBSynchPassword, [DBSynchIsPallet] = @DBSynchIsPallet, [DBSynchSupplierCode] = @DBSynchSupplierCode, [DBSynchLastPalletRowVersion] = @DBSynchLastPalletRowVersion, [DBSynchIsRemote] = @DBSynchIsRemote" & vbCrLf & _
         "WHERE ([DBSynchID] = @DBSynchID)"

        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

        ' Add timeout.
        scCommand.CommandTimeout = SQLTIMEOUT

        ' Add parameters.
        scCommand.Parameters.Add("@DBSynchID", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@DBSynchSiteName", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@DBSynchURL", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@DBSynchIsClient", SqlDbType.Bit)
        scCommand.Parameters.Add("@DBSynchIsActive", SqlDbType.Bit)
        scCommand.Parameters.Add("@DBSynchPassword", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@DBSynchIsPallet", SqlDbType.Bit)
        scCommand.Parameters.Add("@DBSynchSupplierCode", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@DBSynchLastPalletRowVersion", SqlDbType.BigInt)
        scCommand.Parameters.Add("@DBSynchIsRemote", SqlDbType.Bit)

        Return scCommand
    End Function

    ''' <summary>
    ''' Deletes at most the row with the matching key; no match deletes nothing and raises no error.
    ''' </summary>
    Protected Shared Function CreateDelete(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        Dim strSQL As String = "DELETE FROM [xDBSynch]" & vbCrLf & _
         "WHERE [DBSynchID] = @DBSynchID"

        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

        ' Add timeout.
        scCommand.CommandTimeout = SQLTIMEOUT

        ' Add parameters.
        scCommand.Parameters.Add("@DBSynchID", SqlDbType.UniqueIdentifier)

        Return scCommand
    End Function

    ''' <summary>
    ''' Builds one batch: MERGE xDBSynch from #Source, capturing each action and the staging row's
    ''' __RecordIndex__ into a table variable, then selecting it for ProcessMerge. The match treats
    ''' two NULL keys as equal. Each flag adds one WHEN branch: insert for source rows with no
    ''' target, delete for target rows with no source, update for matched rows whose __MODIFIED__ is
    ''' 1.
    ''' </summary>
    Protected Shared Function CreateBulkMerge(ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal astrPartitionFields() As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        ' Build command text.
        Dim strSQL As String = "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbCrLf & _
         "MERGE INTO [xDBSynch] AS d" & vbCrLf & _
         "USING [#Source] AS s" & vbCrLf & _
         "ON (((d.[DBSynchID] IS NOT NULL AND s.[DBSynchID] IS NOT NULL AND d.[DBSynchID] = s.[DBSynchID]) OR (d.[DBSynchID] IS NULL AND s.[DBSynchID] IS NULL)))" & vbCrLf
        ' Partition fields, when given, add one target-to-source equality per field to the match
        ' condition; both callers here pass Nothing.
        If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then strSQL &= _
         "AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField As String) "d." & EscapeSqlName(strField) & " = s." & EscapeSqlName(strField)).ToArray()) & ")" & vbCrLf
        If blnInsert Then
            strSQL &= "WHEN NOT MATCHED BY TARGET" & vbCrLf & _
             "    THEN INSERT ([DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword], [DBSynchIsPallet], [DBSynchSupplierCode], [DBSynchLastPalletRowVersion], [DBSynchIsRemote])" & vbCrLf & _
             "    VALUES (s.[DBSynchID], s.[DBSynchSiteName], s.[DBSynchURL], s.[DBSynchIsClient], s.[DBSynchIsActive], s.[DBSynchPassword], s.[DBSynchIsPallet], s.[DBSynchSupplierCode], s.[DBSynchLastPalletRowVersion], s.[DBSynchIsRemote])" & vbCrLf
        End If
        If blnDelete Then
            If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
                ' With partition fields, deletion of unmatched target rows is limited to rows
                ' whose field equals a parameter named @ plus the field name.
                strSQL &= "WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField As String) "d." & EscapeSqlName(strField) & " = @" & strField).ToArray()) & ")" & vbCrLf
            Else
                strSQL &= "WHEN NOT MATCHED BY SOURCE" & vbCrLf
            End If
            strSQL &= "    THEN DELETE" & vbCrLf
        End If
        If blnUpdate Then
            ' Matched rows whose flag is 0 produce no action and no output row, so they are not
            ' counted. The key is absent from the SET list because it is the match column.
            strSQL &= "WHEN MATCHED AND " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & vbCrLf & _
             "    THEN UPDATE SET d.[DBSynchSiteName] = s.[DBSynchSiteName], d.[DBSynchURL] = s.[DBSynchURL], d.[DBSynchIsClient] = s.[DBSynchIsClient], d.[DBSynchIsActive] = s.[DBSynchIsActive], d.[DBSynchPassword] = s.[DBSynchPassword], d.[DBSynchIsPallet] = s.[DBSynchIsPallet], d.[DBSynchSupplierCode] = s.[DBSynchSupplierCode], d.[DBSynchLastPalletRowVersion] = s.[DBSynchLastPalletRowVersion], d.[DBSynchIsRemote] = s.[DBSynchIsRemote]" & vbCrLf
        End If
        ' Output rows are collected into @Output and returned by the trailing SELECT, so the
        ' reader sees a single result set of action and record index.
        strSQL &= "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbCrLf & _
         "SELECT * FROM @Output"

        ' Create the command.
        Dim scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

        ' Set the command timeout.
        scCommand.CommandTimeout = SQLTIMEOUT

        Return scCommand
    End Function

    ''' <summary>
    ''' Uses the same NULL-tolerant key match as the MERGE; every target row joined to a staged key
    ''' is removed.
    ''' </summary>
    Protected Shared Function CreateBulkDelete(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        ' Build command text.
        Dim strSQL As String = "DELETE d" & vbCrLf & _
         "FROM [xDBSynch] d" & vbCrLf & _
         "INNER JOIN [#Source] s ON (((d.[DBSynchID] IS NOT NULL AND s.[DBSynchID] IS NOT NULL AND d.[DBSynchID] = s.[DBSynchID]) OR (d.[DBSynchID] IS NULL AND s.[DBSynchID] IS NULL)))"

        ' Create the command.
        Dim scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

        ' Set the command timeout.
        scCommand.CommandTimeout = SQLTIMEOUT

        Return scCommand
    End Function

    ''' <summary>
    ''' Brackets a name and doubles any closing bracket inside it, so a]b becomes [a]]b].
    ''' </summary>
    Protected Shared Function EscapeSqlName(ByVal strName As String) As String
        Return "[" & strName.Replace("]", "]]") & "]"
    End Function
#End Region

#Region "Inner Classes"
    ''' <summary>
    ''' Counts returned by merges. Total is computed once in the constructor and does not follow
    ''' later changes to the other fields. Example: New Changes(2, 1, 0) gives Total 3.
    ''' </summary>
    Public Structure Changes
        Public Total As Integer
        Public Inserted As Integer
        Public Updated As Integer
        Public Deleted As Integer

        Public Sub New(ByVal intInserted As Integer, ByVal intUpdated As Integer, ByVal intDeleted As Integer)
            Me.Total = intInserted + intUpdated + intDeleted
            Me.Inserted = intInserted
            Me.Updated = intUpdated
            Me.Deleted = intDeleted
        End Sub
    End Structure

    ''' <summary>
    ''' Holds the column position of each field in one reader's result, or -1 when the column is
    ''' absent, for the ordinal-based constructor. It is built once per reader and can be reused for
    ''' every row.
    ''' </summary>
    Public NotInheritable Class Ordinals
        Public FieldDBSynchID As Integer
        Public FieldDBSynchSiteName As Integer
        Public FieldDBSynchURL As Integer
        Public FieldDBSynchIsClient As Integer
        Public FieldDBSynchIsActive As Integer
        Public FieldDBSynchPassword As Integer
        Public FieldDBSynchIsPallet As Integer
        Public FieldDBSynchSupplierCode As Integer
        Public FieldDBSynchLastPalletRowVersion As Integer
        Public FieldDBSynchIsRemote As Integer

        ''' <summary>
        ''' Names are compared case-insensitively by lowercasing both sides. An optional prefix goes
        ''' before every looked-up name: with prefix x_, DBSynchURL is found at the column named
        ''' x_dbsynchurl. If two columns share a name, IndexOf returns the first.
        ''' </summary>
        Public Sub New(ByVal drReader As SqlClient.SqlDataReader, Optional ByVal strFieldPrefix As String = Nothing)
            Dim lstFieldNames As New List(Of String)()
            For intIndex As Integer = 0 To drReader.FieldCount - 1
                lstFieldNames.Add(drReader.GetName(intIndex).ToLower())
            Next intIndex

            ' If() turns a Nothing prefix into an empty string, so the bare names are looked up.
            FieldDBSynchID = lstFieldNames.IndexOf(((If(strFieldPrefix, String.Empty)) & "DBSynchID").ToLower())
            FieldDBSynchSiteName = lstFieldNames.IndexOf(((If(strFieldPrefix, String.Empty)) & "DBSynchSiteName").ToLower())
            FieldDBSynchURL = lstFieldNames.IndexOf(((If(strFieldPrefix, String.Empty)) & "DBSynchURL").ToLower())
            FieldDBSynchIsClient = lstFieldNames.IndexOf(((If(strFieldPrefix, String.Empty)) & "DBSynchIsClient").ToLower())
            FieldDBSynchIsActive = lstFieldNames.IndexOf(((If(strFieldPrefix, String.Empty)) & "DBSynchIsActive").ToLower())
            FieldDBSynchPassword = lstFieldNames.IndexOf(((If(strFieldPrefix, String.Empty)) & "DBSynchPassword").ToLower())
            FieldDBSynchIsPallet = lstFieldNames.IndexOf(((If(strFieldPrefix, String.Empty)) & "DBSynchIsPallet").ToLower())
            FieldDBSynchSupplierCode = lstFieldNames.IndexOf(((If(strFieldPrefix, String.Empty)) & "DBSynchSupplierCode").ToLower())
            FieldDBSynchLastPalletRowVersion = lstFieldNames.IndexOf(((If(strFieldPrefix, String.Empty)) & "DBSynchLastPalletRowVersion").ToLower())
            FieldDBSynchIsRemote = lstFieldNames.IndexOf(((If(strFieldPrefix, String.Empty)) & "DBSynchIsRemote").ToLower())
        End Sub
    End Class
#End Region

#Region "Async Methods"
    ''' <summary>
    ''' Async twin of GetCount; the Using wraps the Await, so the command stays alive until the
    ''' scalar completes.
    ''' </summary>
    Public Shared Async Function GetCountAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        Using oCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return CInt(Await LoadFromScalarAsync(oCommand))
        End Using
    End Function

    Public Shared Async Function LoadAllAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of List(Of DbPcsxDBSynch))
        Using oCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return Await LoadFromCommandListAsync(oCommand)
        End Using
    End Function

    Public Shared Async Function LoadByIDAsync(ByVal gDBSynchID As System.Guid, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of DbPcsxDBSynch)
        Using oCommand As SqlCommand = CreateSelect(New String() {"[DBSynchID] = @DBSynchID"}, New SqlParameter() {CreateParam("@DBSynchID", SqlDbType.UniqueIdentifier, gDBSynchID)}, Nothing, scConnection, stTransaction)
            Return Await LoadFromCommandAsync(oCommand)
        End Using
    End Function

    ''' <summary>
    ''' Async twin of Save with the same flag logic; flags are cleared only after the awaited
    ''' command completes without error.
    ''' </summary>
    Public Async Function SaveAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task
        If m_blnIsNew Then
            ' Insert the record.
            Using oCommand As SqlCommand = CreateInsert(scConnection, stTransaction)
                ' Set command parameter values.
                SetParamsInsert(oCommand)

                ' Execute the command to insert the record.
                Await oCommand.ExecuteNonQueryAsync()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        ElseIf m_blnIsDirty Then
            ' Update the record.
            Using oCommand As SqlCommand = CreateUpdate(scConnection, stTransaction)
                ' Set command parameter values.
                SetParamsUpdate(oCommand)

                ' Execute the command to update the record.
                Await oCommand.ExecuteNonQueryAsync()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        End If
    End Function

    ''' <summary>
    ''' Async twin of Delete; new records send no command.
    ''' </summary>
    Public Async Function DeleteAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task
        If Not m_blnIsNew Then
            ' Delete the record.
            Using oCommand As SqlCommand = CreateDelete(scConnection, stTransaction)
                ' Set command parameter values.
                SetParamsDelete(oCommand)

                ' Execute the command to delete the record.
                Await oCommand.ExecuteNonQueryAsync()
            End Using
        End If
    End Function

    ''' <summary>
    ''' Same filtering as Save: only new or dirty records are staged, and nothing is deleted.
    ''' </summary>
    Public Shared Async Function SaveAsync(ByVal lstRecords As List(Of DbPcsxDBSynch), _
                                ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
        Dim agenRecords As New LinkedList(Of DbPcsxDBSynch)()
        For Each genRecord As DbPcsxDBSynch In lstRecords
            If genRecord.m_blnIsNew OrElse genRecord.m_blnIsDirty Then agenRecords.AddLast(genRecord)
        Next
        Return Await BulkMergeAsync(agenRecords.ToArray(), True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Full synchronization like Sync: table rows absent from the list are deleted, and an empty
    ''' list empties the table.
    ''' </summary>
    Public Shared Async Function SyncAsync(ByVal lstRecords As List(Of DbPcsxDBSynch), _
                                ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
        Return Await BulkMergeAsync(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
    End Function

    Public Shared Async Function DeleteAsync(ByVal lstRecords As List(Of DbPcsxDBSynch), _
                                ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        Return Await BulkDeleteAsync(lstRecords.ToArray(), scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Same sequence and error handling as BulkMerge, with create, upload and merge awaited; the
    ''' cleanup drop in the Finally runs synchronously.
    ''' </summary>
    Protected Shared Async Function BulkMergeAsync(ByVal atRecords() As DbPcsxDBSynch, ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Changes)
        ' Create the source temp table.
        Dim oChanges As Changes
        Dim oException As Exception = Nothing
        Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)
        Try
            ' Upload the merge objects.
            Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)

            ' Execute the bulk merge.
            Using oCommand As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                oChanges = Await ProcessMergeAsync(atRecords, oCommand, scConnection, stTransaction)
            End Using
        Catch oEx As Exception
            oException = oEx
        Finally
            ' Drop the temp table.
            If oException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try
        If oException IsNot Nothing Then Throw oException

        For Each oRecord In atRecords
            oRecord.m_blnIsNew = False
            oRecord.m_blnIsDirty = False
        Next

        Return oChanges
    End Function

    ''' <summary>
    ''' Keeps the affected count in a local and returns it after cleanup and the rethrow check,
    ''' instead of returning from inside the Try.
    ''' </summary>
    Protected Shared Async Function BulkDeleteAsync(ByVal atRecords() As DbPcsxDBSynch, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Integer)
        ' Create the source temp table.
        Dim intDeleted As Integer
        Dim oException As Exception = Nothing
        Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)
        Try
            ' Upload the delete objects.
            Using oTable As DataTable = CreateBulkDeleteTable()
                ' Populate the table.
                For Each oRecord As DbPcsxDBSynch In atRecords
                    Dim oRow As DataRow = oTable.NewRow()
                    oRecord.SetRowDelete(oRow)
                    oTable.Rows.Add(oRow)
                Next

                ' Bulk copy to the temp table.
                Using oBulkCopy As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    ' Setup the bulk copy object.
                    oBulkCopy.DestinationTableName = "#Source"

                    ' Add column mappings.
                    For Each oColumn As DataColumn In oTable.Columns
                        oBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(oColumn.ColumnName, oColumn.ColumnName))
                    Next

                    ' Upload.
                    Await oBulkCopy.WriteToServerAsync(oTable)
                End Using
            End Using

            ' Execute the bulk delete.
            Using oCommand As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                intDeleted = Await oCommand.ExecuteNonQueryAsync()
            End Using
        Catch oEx As Exception
            oException = oEx
        Finally
            ' Drop the temp table.
            If oException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try

        If oException IsNot Nothing Then Throw oException

        Return intDeleted
    End Function

    ''' <summary>
    ''' Awaited version of ProcessMerge with the same tally rules.
    ''' </summary>
    Protected Shared Async Function ProcessMergeAsync(ByVal atRecords() As DbPcsxDBSynch, ByVal scMerge As SqlCommand, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Changes)
        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer

        Using drValues As SqlDataReader = Await scMerge.ExecuteReaderAsync()
            Try
                While Await drValues.ReadAsync()
                    Dim strAction As String = CType(drValues(0), String).ToLowerInvariant()
                    Select Case strAction
                        Case "insert"
                            intInserted += 1
                        Case "update"
                            intUpdated += 1
                        Case "delete"
                            intDeleted += 1
                    End Select
                End While
            Finally
                drValues.Close()
            End Try
        End Using

        Return New Changes(intInserted, intUpdated, intDeleted)
    End Function

    ''' <summary>
    ''' Awaited version of UploadMergeRecordsToTemp; the DataTable is built fully in memory before
    ''' the asynchronous bulk copy starts.
    ''' </summary>
    Protected Shared Async Function UploadMergeRecordsToTempAsync(ByVal atRecords() As DbPcsxDBSynch, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        Using oTable As DataTable = CreateBulkMergeTable()
            ' Populate the table.
            For Each oRecord As DbPcsxDBSynch In atRecords
                Dim oRow As DataRow = oTable.NewRow()
                oRecord.SetRowMerge(oRow)
                oTable.Rows.Add(oRow)
            Next

            ' Bulk copy to the temp table.
            Using oBulkCopy As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                ' Setup the bulk copy object.
                oBulkCopy.DestinationTableName = "#Source"

                ' Add column mappings.
                For Each oColumn As DataColumn In oTable.Columns
                    oBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(oColumn.ColumnName, oColumn.ColumnName))
                Next

                ' Upload.
                Await oBulkCopy.WriteToServerAsync(oTable)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Same #Source layout as CreateMergeSourceTempTable; the two scripts must stay identical
    ''' because either one may create the table the MERGE reads.
    ''' </summary>
    Protected Shared Async Function CreateMergeSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        ' Build command text.
        Dim strSQL As String = "CREATE TABLE [#Source] ([DBSynchID] UNIQUEIDENTIFIER, [DBSynchSiteName] NVARCHAR(MAX), [DBSynchURL] NVARCHAR(MAX), [DBSynchIsClient] BIT, [DBSynchIsActive] BIT, [DBSynchPassword] NVARCHAR(MAX), [DBSynchIsPallet] BIT, [DBSynchSupplierCode] NVARCHAR(MAX), [DBSynchLastPalletRowVersion] BIGINT, [DBSynchIsRemote] BIT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
        ' Create the command.
        Using oCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
            ' Set timeout.
            oCommand.CommandTimeout = SQLTIMEOUT

            ' Execute.
            Await oCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Same one-column layout as the synchronous delete staging table.
    ''' </summary>
    Protected Shared Async Function CreateDeleteSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        ' Build command text.
        Dim strSQL As String = "CREATE TABLE [#Source] ([DBSynchID] UNIQUEIDENTIFIER)"
        ' Create the command.
        Using oCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
            ' Set timeout.
            oCommand.CommandTimeout = SQLTIMEOUT

            ' Execute.
            Await oCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Drops #Source by name, awaiting the command.
    ''' </summary>
    Protected Shared Async Function DropSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        ' Build command text.
        Dim strSQL As String = "DROP TABLE [#Source]"
        ' Create the command.
        Using oCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
            ' Set timeout.
            oCommand.CommandTimeout = SQLTIMEOUT

            ' Execute.
            Await oCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Awaits ExecuteScalarAsync; the result is Nothing when the query returns no rows.
    ''' </summary>
    Protected Shared Async Function LoadFromScalarAsync(ByVal scCommand As SqlClient.SqlCommand) As Task(Of Object)
        Return Await scCommand.ExecuteScalarAsync()
    End Function

    ''' <summary>
    ''' Awaited version of LoadFromCommand: first row only, Nothing when empty, columns read by
    ''' position.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandAsync(ByVal scCommand As SqlClient.SqlCommand) As Task(Of DbPcsxDBSynch)
        Dim genRecord As DbPcsxDBSynch = Nothing

        ' Execute the command.
        Using drReader As SqlClient.SqlDataReader = Await scCommand.ExecuteReaderAsync()
            Try
                ' Advance to the next record.
                If Await drReader.ReadAsync() Then
                    ' Load the record.
                    genRecord = New DbPcsxDBSynch(drReader)
                End If
            Finally
                ' Close the reader.
                drReader.Close()
            End Try
        End Using

        Return genRecord
    End Function

    ''' <summary>
    ''' Awaited version of LoadFromCommandList; each ReadAsync is awaited before that row is turned
    ''' into a record.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandListAsync(ByVal scCommand As SqlClient.SqlCommand) As Task(Of List(Of DbPcsxDBSynch))
        Dim lstRecords As New List(Of DbPcsxDBSynch)()

        ' Execute the command.
        Using drReader As SqlClient.SqlDataReader = Await scCommand.ExecuteReaderAsync()
            Try
                ' Advance to the next record.
                While Await drReader.ReadAsync()
                    ' Load the record.
                    lstRecords.Add(New DbPcsxDBSynch(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using

        Return lstRecords
    End Function
#End Region


End Class
