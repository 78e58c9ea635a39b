' Maps rows of the PosSpecials table to objects that track whether they are new or edited, and
' reads and writes them through SqlClient, either one row at a time or in bulk. Single records use
' parameterised SELECT, INSERT, UPDATE and DELETE commands, and the SetParams methods and the
' positional reader constructor rely on a fixed parameter and column order. Bulk saves and syncs
' run in a fixed sequence: create a session temp table #Source, bulk-copy the records into it, run
' one MERGE against PosSpecials, count the actions it outputs, drop the temp table, and then clear
' the records' new and dirty flags. Bulk deletes follow the same create, upload, act and drop
' order with an ID-only temp table. Each synchronous public method has an Async twin that takes
' the same steps.
Imports System.ComponentModel

Public Class DbPcsPosSpecial
    Implements Global.System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Raised through RaisePropertyChanged by the property setters, and only when the stored value
    ''' actually changes.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' CommandTimeout is counted in seconds, so 30 lets each command run 30 seconds.
    ''' </summary>
    Public Const SQLTIMEOUT = 30
    ''' <summary>
    ''' Names the per-row flag column in the merge DataTable and in the MERGE's WHEN MATCHED test.
    ''' It must equal the __MODIFIED__ column written literally in the CREATE TABLE text, because
    ''' the bulk copy maps columns by name.
    ''' </summary>
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"


    ''' <summary>
    ''' Primary key value. The public constructor fills it with a fresh Guid, so a new record has a
    ''' key before its first insert.
    ''' </summary>
    Private m_gSpecialID As System.Guid
    Private m_strSpecialName As String
    Private m_decSpecialTotal As Decimal
    Private m_blnSpecialEnabled As Boolean

    ''' <summary>
    ''' True only for records made by the public constructor. The reader constructors leave it
    ''' False, so loaded records never take the insert path. It is cleared after a successful insert
    ''' or bulk merge.
    ''' </summary>
    Private m_blnIsNew As Boolean
    ''' <summary>
    ''' Set by the SpecialName, SpecialTotal and SpecialEnabled setters when their value changes. It
    ''' decides whether Save runs an UPDATE, and it is uploaded as the __MODIFIED__ flag that gates
    ''' the MERGE update branch.
    ''' </summary>
    Private m_blnIsDirty As Boolean

    ''' <summary>
    ''' Bracketed column names in the same order as the SELECT list in CreateSelect and the
    ''' positions 0 to 3 read by the protected reader constructor.
    ''' </summary>
    Public Shared ReadOnly EscapedSelectFields As String() = {
        "[SpecialID]",
        "[SpecialName]",
        "[SpecialTotal]",
        "[SpecialEnabled]"
    }

    Public Property SpecialID() As System.Guid
        Get
            Return m_gSpecialID
        End Get
        Set(value As System.Guid)
            ' Object.Equals compares the boxed Guids, so assigning the same key raises no event.
            ' Unlike the other setters, this one does not set the dirty flag, so on a loaded
            ' record a key change alone does not make Save write anything.
            If Object.Equals(m_gSpecialID, value) Then
                Return
            End If
            m_gSpecialID = value
            RaisePropertyChanged("SpecialID")
        End Set
    End Property

    Public Property SpecialName() As String
        Get
            Return m_strSpecialName
        End Get
        Set(value As String)
            ' Object.Equals compares strings by text, and Nothing equals Nothing, so reassigning
            ' an equal value neither marks the record dirty nor raises PropertyChanged.
            If Object.Equals(m_strSpecialName, value) Then
                Return
            End If
            m_strSpecialName = value
            m_blnIsDirty = True
            RaisePropertyChanged("SpecialName")
        End Set
    End Property

    Public Property SpecialTotal As Decimal
        Get
            Return m_decSpecialTotal
        End Get
        Set(value As Decimal)
            ' Boxed Decimal equality is by numeric value, so changing 1.0 to 1.00 counts as no
            ' change and leaves the record clean.
            If Object.Equals(m_decSpecialTotal, value) Then
                Return
            End If
            m_decSpecialTotal = value
            m_blnIsDirty = True
            RaisePropertyChanged("SpecialTotal")
        End Set
    End Property

    Public Property SpecialEnabled As Boolean
        Get
            Return m_blnSpecialEnabled
        End Get
        Set(value As Boolean)
            ' Only a real flip of the flag marks the record dirty and notifies listeners.
            If Object.Equals(m_blnSpecialEnabled, value) Then
                Return
            End If
            m_blnSpecialEnabled = value
            m_blnIsDirty = True
            RaisePropertyChanged("SpecialEnabled")
        End Set
    End Property

    ''' <summary>
    ''' Public construction is the only path that sets m_blnIsNew, so Save and the bulk save will
    ''' insert this record. The dirty flag stays False until a setter changes a value.
    ''' </summary>
    Public Sub New()
        m_gSpecialID = System.Guid.NewGuid
        m_blnIsNew = True
    End Sub


    ''' <summary>
    ''' Reads columns by position, so the reader must return SpecialID, SpecialName, SpecialTotal
    ''' and SpecialEnabled as columns 0 to 3, which is the order CreateSelect emits. The resulting
    ''' record is neither new nor dirty.
    ''' </summary>
    Protected Sub New(drReader As System.Data.SqlClient.SqlDataReader)
        m_gSpecialID = If(drReader(0), CType(Nothing, System.Guid))
        m_strSpecialName = CType(drReader(1), String)
        m_decSpecialTotal = CType(drReader(2), Decimal)
        m_blnSpecialEnabled = CType(drReader(3), Boolean)
    End Sub

    ''' <summary>
    ''' Looks up each field's column index once, by name, so that many rows can be read from a
    ''' reader whose column order or naming differs from CreateSelect.
    ''' </summary>
    Public NotInheritable Class Ordinals
        Public FieldSpecialID As Integer
        Public FieldSpecialName As Integer
        Public FieldSpecialTotal As Integer
        Public FieldSpecialEnabled As Integer

        ''' <summary>
        ''' Names are compared lower-cased, so matching ignores case. With strFieldPrefix "s_" the
        ''' SpecialID lookup searches for "s_specialid". A missing column yields -1, and if a name
        ''' occurs twice the first index wins.
        ''' </summary>
        Public Sub New(drReader As System.Data.SqlClient.SqlDataReader, Optional strFieldPrefix As String = Nothing)
            Dim lstFields As New List(Of String)
            For intField As Integer = 0 To drReader.FieldCount - 1
                lstFields.Add(drReader.GetName(intField).ToLower)
            Next
            FieldSpecialID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "SpecialID").ToLower)
            FieldSpecialName = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "SpecialName").ToLower)
            FieldSpecialTotal = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "SpecialTotal").ToLower)
            FieldSpecialEnabled = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "SpecialEnabled").ToLower)
        End Sub
    End Class

    ''' <summary>
    ''' Any field whose ordinal is -1 is skipped and keeps its default: an empty Guid, Nothing, 0 or
    ''' False. As with the positional constructor, the record starts neither new nor dirty.
    ''' </summary>
    Public Sub New(drReader As System.Data.SqlClient.SqlDataReader, oOrdinals As Ordinals)
        If oOrdinals.FieldSpecialID > -1 Then
            m_gSpecialID = If(drReader(oOrdinals.FieldSpecialID), CType(Nothing, System.Guid))
        End If
        If oOrdinals.FieldSpecialName > -1 Then
            m_strSpecialName = CType(drReader(oOrdinals.FieldSpecialName), String)
        End If
        If oOrdinals.FieldSpecialTotal > -1 Then
            m_decSpecialTotal = CType(drReader(oOrdinals.FieldSpecialTotal), Decimal)
        End If
        If oOrdinals.FieldSpecialEnabled > -1 Then
            m_blnSpecialEnabled = CType(drReader(oOrdinals.FieldSpecialEnabled), Boolean)
        End If
    End Sub

    ''' <summary>
    ''' Called only after a backing field has been changed, with the property's name as the
    ''' argument.
    ''' </summary>
    Protected Sub RaisePropertyChanged(strPropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))
    End Sub

    Protected Sub SetParamsInsert(scCommand As System.Data.SqlClient.SqlCommand)
        scCommand.Parameters(0).Value = m_gSpecialID
        scCommand.Parameters(1).Value = m_strSpecialName
        scCommand.Parameters(2).Value = m_decSpecialTotal
        scCommand.Parameters(3).Value = m_blnSpecialEnabled
    End Sub

    ''' <summary>
    ''' The UPDATE text binds its parameters by name, but this method fills them by index, so it
    ''' depends on the Add order in CreateUpdate staying as it is.
    ''' </summary>
    Protected Sub SetParamsUpdate(scCommand As System.Data.SqlClient.SqlCommand)
        scCommand.Parameters(0).Value = m_gSpecialID
        scCommand.Parameters(1).Value = m_strSpecialName
        scCommand.Parameters(2).Value = m_decSpecialTotal
        scCommand.Parameters(3).Value = m_blnSpecialEnabled
    End Sub

    Protected Sub SetParamsDelete(scCommand As System.Data.SqlClient.SqlCommand)
        scCommand.Parameters(0).Value = m_gSpecialID
    End Sub

    ''' <summary>
    ''' Column positions follow CreateBulkMergeTable, and position 4 is the __MODIFIED__ flag. A
    ''' record whose dirty flag is False is therefore uploaded but skipped by the MERGE update
    ''' branch.
    ''' </summary>
    Protected Sub SetRowMerge(drRow As DataRow)
        drRow(0) = m_gSpecialID
        drRow(1) = m_strSpecialName
        drRow(2) = m_decSpecialTotal
        drRow(3) = m_blnSpecialEnabled
        drRow(4) = m_blnIsDirty
    End Sub

    ''' <summary>
    ''' Fills the single SpecialID column of the table built by CreateBulkDeleteTable.
    ''' </summary>
    Protected Sub SetRowDelete(drRow As DataRow)
        drRow(0) = m_gSpecialID
    End Sub

    ''' <summary>
    ''' Counts every row of PosSpecials, because no WHERE fragments are passed. ExecuteScalar hands
    ''' back an Object that is converted to Integer on return.
    ''' </summary>
    Public Shared Function GetCount(scConnection As System.Data.SqlClient.SqlConnection, Optional stTransaction As System.Data.SqlClient.SqlTransaction = Nothing) As Integer
        Using cmdCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromScalar(cmdCommand)
        End Using
    End Function

    ''' <summary>
    ''' Builds an unfiltered, unsorted SELECT, so rows come back in whatever order the server
    ''' returns them.
    ''' </summary>
    Public Shared Function LoadAll(scConnection As System.Data.SqlClient.SqlConnection, Optional stTransaction As System.Data.SqlClient.SqlTransaction = Nothing) As List(Of DbPcsPosSpecial)
        Using cmdCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(cmdCommand)
        End Using
    End Function

    ''' <summary>
    ''' The key goes in as a UniqueIdentifier parameter rather than into the SQL text. Returns
    ''' Nothing when no row matches, and only the first row if several do.
    ''' </summary>
    Public Shared Function LoadByID(gSpecialID As System.Guid, scConnection As System.Data.SqlClient.SqlConnection, Optional stTransaction As System.Data.SqlClient.SqlTransaction = Nothing) As DbPcsPosSpecial
        Using cmdCommand = CreateSelect({"[SpecialID] = @SpecialID"}, {
                CreateParam("@SpecialID", System.Data.SqlDbType.UniqueIdentifier, gSpecialID)
            }, Nothing, scConnection, stTransaction)
            Return LoadFromCommand(cmdCommand)
        End Using
    End Function

    ''' <summary>
    ''' Runs an INSERT for a new record, an UPDATE for a loaded record with changes, and nothing
    ''' otherwise. The flags are cleared only after ExecuteNonQuery returns, so if it throws the
    ''' record keeps its state and a repeat call takes the same path.
    ''' </summary>
    Public Sub Save(scConnection As System.Data.SqlClient.SqlConnection, Optional stTransaction As System.Data.SqlClient.SqlTransaction = Nothing)
        If m_blnIsNew Then
            Using cmdCommand = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(cmdCommand)
                cmdCommand.ExecuteNonQuery()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        ElseIf m_blnIsDirty Then
            Using cmdCommand = CreateUpdate(scConnection, stTransaction)
                SetParamsUpdate(cmdCommand)
                cmdCommand.ExecuteNonQuery()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        End If
    End Sub

    ''' <summary>
    ''' A record still flagged as new has no row to remove, so no command is sent for it.
    ''' </summary>
    Public Sub Delete(scConnection As System.Data.SqlClient.SqlConnection, Optional stTransaction As System.Data.SqlClient.SqlTransaction = Nothing)
        If Not m_blnIsNew Then
            Using cmdCommand = CreateDelete(scConnection, stTransaction)
                SetParamsDelete(cmdCommand)
                cmdCommand.ExecuteNonQuery()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Only new or dirty records are uploaded, and with blnDelete False any table rows absent from
    ''' the list are left alone. For three records where one is new, one edited and one unchanged,
    ''' two rows are uploaded; if the new key is not yet in the table, the result is one insert and
    ''' one update, Total 2. An empty selection still creates and drops #Source and returns all
    ''' zeros.
    ''' </summary>
    Public Shared Function Save(lstRecords As List(Of DbPcsPosSpecial), scConnection As System.Data.SqlClient.SqlConnection, Optional stTransaction As System.Data.SqlClient.SqlTransaction = Nothing) As Changes

        Dim lstDirtyOrNew As New LinkedList(Of DbPcsPosSpecial)
        For Each tRecord In lstRecords
            If tRecord.m_blnIsNew OrElse tRecord.m_blnIsDirty Then
                lstDirtyOrNew.AddLast(tRecord)
            End If
        Next
        Return BulkMerge(lstDirtyOrNew.ToArray, True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Uploads every record and runs the MERGE with insert, update and delete enabled and no
    ''' partition fields. Any PosSpecials row whose SpecialID is not in the list is therefore
    ''' deleted, and an empty list deletes every row. Matched records are updated only if their
    ''' dirty flag is set.
    ''' </summary>
    Public Shared Function Sync(lstRecords As List(Of DbPcsPosSpecial), scConnection As System.Data.SqlClient.SqlConnection, Optional stTransaction As System.Data.SqlClient.SqlTransaction = Nothing) As Changes
        Return BulkMerge(lstRecords.ToArray, True, True, True, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Removes the rows whose SpecialID matches a record in the list and returns the server's count
    ''' of deleted rows. The records' flags are not touched.
    ''' </summary>
    Public Shared Function Delete(lstRecords As List(Of DbPcsPosSpecial), scConnection As System.Data.SqlClient.SqlConnection, Optional stTransaction As System.Data.SqlClient.SqlTransaction = Nothing) As Integer
        Return BulkDelete(lstRecords.ToArray, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' The order is fixed: the temp table must exist before the upload, and the upload must finish
    ''' before the MERGE reads #Source. The CREATE runs outside the Try, so if it fails nothing is
    ''' dropped and its exception propagates as is.
    ''' </summary>
    Protected Shared Function BulkMerge(atRecords As DbPcsPosSpecial(), blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As System.Data.SqlClient.SqlConnection, stTransaction As System.Data.SqlClient.SqlTransaction) As Changes
        Dim ceExcp As Exception = Nothing
        CreateMergeSourceTempTable(scConnection, stTransaction)
        Try

            UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)
            Using scMerge = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                BulkMerge = ProcessMerge(atRecords, scMerge, scConnection, stTransaction)
            End Using

        Catch ex As Exception
            ceExcp = ex
        Finally
            ' The temp table is dropped after success, or after a failure when no transaction was
            ' passed. After a failure inside a caller's transaction the drop is skipped, so
            ' #Source remains until that transaction is rolled back or the session ends.
            If ceExcp Is Nothing OrElse stTransaction Is Nothing Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try
        If ceExcp IsNot Nothing Then

            ' The held exception is thrown again only after the Finally has run. The records'
            ' flags are left as they were, so they can be saved again.
            Throw ceExcp
        Else

            ' Every uploaded record is marked saved, including those the MERGE matched but did not
            ' update because their flag was clear.
            For Each tRecord In atRecords
                tRecord.m_blnIsNew = False
                tRecord.m_blnIsDirty = False
            Next
        End If
    End Function

    ''' <summary>
    ''' Same create, upload, act and drop sequence as BulkMerge, except that #Source holds only
    ''' SpecialID values and the action is a joined DELETE.
    ''' </summary>
    Protected Shared Function BulkDelete(atRecords As DbPcsPosSpecial(), scConnection As System.Data.SqlClient.SqlConnection, stTransaction As System.Data.SqlClient.SqlTransaction) As Integer
        Dim ceExcp As Exception = Nothing
        CreateDeleteSourceTempTable(scConnection, stTransaction)
        Try
            Dim dtSource As System.Data.DataTable
            Dim drRow As System.Data.DataRow
            dtSource = CreateBulkDeleteTable()
            Try

                For Each tRecord In atRecords
                    drRow = dtSource.NewRow
                    tRecord.SetRowDelete(drRow)
                    dtSource.Rows.Add(drRow)
                Next
                ' Each DataTable column is mapped by name to the #Source column of the same name,
                ' so the copy does not depend on column position.
                Using sbcUpload As New System.Data.SqlClient.SqlBulkCopy(scConnection, Data.SqlClient.SqlBulkCopyOptions.Default, stTransaction)
                    sbcUpload.DestinationTableName = "#Source"
                    For Each aColumn As System.Data.DataColumn In dtSource.Columns
                        sbcUpload.ColumnMappings.Add(New SqlClient.SqlBulkCopyColumnMapping(aColumn.ColumnName, aColumn.ColumnName))
                    Next
                    sbcUpload.WriteToServer(dtSource)
                End Using
            Finally
                If dtSource IsNot Nothing Then
                    CType(dtSource, IDisposable).Dispose()
                End If
            End Try
            ' The Return inside the Try still runs the Finally, so #Source is dropped before the
            ' count reaches the caller. Duplicate IDs in the list join to the same target row,
            ' which is deleted and counted once.
            Using scDelete = CreateBulkDelete(scConnection, stTransaction)
                Return scDelete.ExecuteNonQuery
            End Using
        Catch ex As Exception
            ceExcp = ex
        Finally
            If ceExcp Is Nothing OrElse stTransaction Is Nothing Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try
        If ceExcp IsNot Nothing Then

            Throw ceExcp
        End If
    End Function

    Protected Shared Function ProcessMerge(atRecords As DbPcsPosSpecial(), scMerge As System.Data.SqlClient.SqlCommand, scConnection As System.Data.SqlClient.SqlConnection, stTransaction As System.Data.SqlClient.SqlTransaction) As Changes
        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer
        Using drReader = scMerge.ExecuteReader
            Try
                While drReader.Read()
                    Select Case CType(drReader(0), String).ToLowerInvariant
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
    ''' Builds an in-memory table with one row per record, in array order, and bulk-copies it into
    ''' #Source. #Source also has the identity column __RecordIndex__, which the DataTable lacks, so
    ''' mapping by name lets the server fill that column itself.
    ''' </summary>
    Protected Shared Sub UploadMergeRecordsToTemp(atRecords As DbPcsPosSpecial(), scConnection As System.Data.SqlClient.SqlConnection, stTransaction As System.Data.SqlClient.SqlTransaction)
        Dim dtSource As System.Data.DataTable
        Dim drRow As System.Data.DataRow
        dtSource = CreateBulkMergeTable()
        Try

            For Each tRecord In atRecords
                drRow = dtSource.NewRow
                tRecord.SetRowMerge(drRow)
                dtSource.Rows.Add(drRow)
            Next
            Using sbcUpload As New System.Data.SqlClient.SqlBulkCopy(scConnection, Data.SqlClient.SqlBulkCopyOptions.Default, stTransaction)
                sbcUpload.DestinationTableName = "#Source"
                For Each aColumn As System.Data.DataColumn In dtSource.Columns
                    sbcUpload.ColumnMappings.Add(New SqlClient.SqlBulkCopyColumnMapping(aColumn.ColumnName, aColumn.ColumnName))
                Next

                sbcUpload.WriteToServer(dtSource)
            End Using
        Finally
            ' The DataTable is disposed whether or not the copy succeeds.
            If dtSource IsNot Nothing Then
                CType(dtSource, IDisposable).Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Creates a local temp table that is visible only to this connection's session. The CREATE
    ''' fails if #Source already exists there, so the previous bulk call's table must have been
    ''' dropped first. __RecordIndex__ counts from 0 in each fresh table, and __MODIFIED__ is NOT
    ''' NULL, so every uploaded row must carry the flag, which SetRowMerge always writes.
    ''' </summary>
    Protected Shared Sub CreateMergeSourceTempTable(scConnection As System.Data.SqlClient.SqlConnection, stTransaction As System.Data.SqlClient.SqlTransaction)
        Dim strSql As String = "CREATE TABLE [#Source] ([SpecialID] UNIQUEIDENTIFIER, [SpecialName] VARCHAR(MAX), [SpecialTotal] MONEY, [SpecialEnabled] BIT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
        Using scCommand As New System.Data.SqlClient.SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' ID-only variant used by the bulk delete. It shares the #Source name, so it cannot exist
    ''' alongside a merge table on the same session.
    ''' </summary>
    Protected Shared Sub CreateDeleteSourceTempTable(scConnection As System.Data.SqlClient.SqlConnection, stTransaction As System.Data.SqlClient.SqlTransaction)
        Dim strSql As String = "CREATE TABLE [#Source] ([SpecialID] UNIQUEIDENTIFIER)"
        Using scCommand As New System.Data.SqlClient.SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Shared by both bulk paths, since both name their table #Source.
    ''' </summary>
    Protected Shared Sub DropSourceTempTable(scConnection As System.Data.SqlClient.SqlConnection, stTransaction As System.Data.SqlClient.SqlTransaction)
        Dim strSql As String = "DROP TABLE [#Source]"
        Using scCommand As New System.Data.SqlClient.SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Column names must equal the #Source column names because the bulk copy maps by name, and the
    ''' column order must match the positions SetRowMerge writes to. The DataTable's own name is not
    ''' used as the copy destination.
    ''' </summary>
    Protected Shared Function CreateBulkMergeTable() As System.Data.DataTable
        Dim dtTable As New System.Data.DataTable("PosSpecials")
        dtTable.Columns.Add("SpecialID", GetType(System.Guid))
        dtTable.Columns.Add("SpecialName", GetType(String))
        dtTable.Columns.Add("SpecialTotal", GetType(Decimal))
        dtTable.Columns.Add("SpecialEnabled", GetType(Boolean))
        dtTable.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        Return dtTable
    End Function

    ''' <summary>
    ''' Single-column table whose one position matches what SetRowDelete fills.
    ''' </summary>
    Protected Shared Function CreateBulkDeleteTable() As System.Data.DataTable
        Dim dtTable As New System.Data.DataTable("PosSpecials")
        dtTable.Columns.Add("SpecialID", GetType(System.Guid))
        Return dtTable
    End Function

    ''' <summary>
    ''' Returns the first column of the first row as an untyped Object.
    ''' </summary>
    Protected Shared Function LoadFromScalar(scCommand As System.Data.SqlClient.SqlCommand) As Object
        Return scCommand.ExecuteScalar()
    End Function

    ''' <summary>
    ''' Reads at most one row through the positional constructor and returns Nothing when the
    ''' command yields no rows.
    ''' </summary>
    Protected Shared Function LoadFromCommand(scCommand As System.Data.SqlClient.SqlCommand) As DbPcsPosSpecial
        Dim tRecord As DbPcsPosSpecial = Nothing

        Using drReader = scCommand.ExecuteReader()
            Try
                If drReader.Read() Then
                    tRecord = New DbPcsPosSpecial(drReader)
                End If
            Finally
                drReader.Close()
            End Try
        End Using
        Return tRecord
    End Function

    ''' <summary>
    ''' Each row becomes a record through the positional constructor, so the command's column order
    ''' must match CreateSelect. An empty result gives an empty list, never Nothing.
    ''' </summary>
    Protected Shared Function LoadFromCommandList(scCommand As System.Data.SqlClient.SqlCommand) As List(Of DbPcsPosSpecial)
        Dim lstRecords As New List(Of DbPcsPosSpecial)

        Using drReader = scCommand.ExecuteReader()
            Try
                While drReader.Read()
                    lstRecords.Add(New DbPcsPosSpecial(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using
        Return lstRecords
    End Function

    ''' <summary>
    ''' The value is sent as a typed parameter, so it never becomes part of the SQL text.
    ''' </summary>
    Protected Shared Function CreateParam(strName As String, sdtType As System.Data.SqlDbType, objValue As Object) As System.Data.SqlClient.SqlParameter
        Return New System.Data.SqlClient.SqlParameter(strName, sdtType) With {.Value = objValue}
    End Function

    Protected Shared Function CreateCount(astrWhere As String(), aspParams As System.Data.SqlClient.SqlParameter(), scConnection As System.Data.SqlClient.SqlConnection, stTransaction As System.Data.SqlClient.SqlTransaction) As System.Data.SqlClient.SqlCommand
        Dim strSql As String
        strSql = "SELECT COUNT(*)
FROM [PosSpecials]"

        If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then
            strSql &= vbNewLine & "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")"
        End If
        CreateCount = New System.Data.SqlClient.SqlCommand(strSql, scConnection, stTransaction)
        CreateCount.CommandTimeout = SQLTIMEOUT
        If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then
            CreateCount.Parameters.AddRange(aspParams)
        End If
        Return CreateCount
    End Function

    ''' <summary>
    ''' Passes a limit of -1, which means no TOP clause.
    ''' </summary>
    Protected Shared Function CreateSelect(astrWhere As String(), aspParams As System.Data.SqlClient.SqlParameter(), astrSort As String(), scConnection As System.Data.SqlClient.SqlConnection, stTransaction As System.Data.SqlClient.SqlTransaction) As System.Data.SqlClient.SqlCommand
        Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Any limit of 0 or more adds TOP (n), and a limit of 0 yields an empty result. The column
    ''' list order is what the positional reader constructor depends on. Sort fragments are joined
    ''' with commas after ORDER BY, as written.
    ''' </summary>
    Protected Shared Function CreateSelect(astrWhere As String(), aspParams As System.Data.SqlClient.SqlParameter(), astrSort As String(), intLimit As Integer, scConnection As System.Data.SqlClient.SqlConnection, stTransaction As System.Data.SqlClient.SqlTransaction) As System.Data.SqlClient.SqlCommand
        Dim strSql As String
        If intLimit < 0 Then
            strSql = "SELECT "
        Else
            strSql = "SELECT TOP (" & CType(intLimit, String) & ") "
        End If
        strSql &= "[SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled]
FROM [PosSpecials]"

        If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then
            strSql &= vbNewLine & "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")"
        End If
        If astrSort IsNot Nothing AndAlso astrSort.Length > 0 Then
            strSql &= vbNewLine & "ORDER BY " & String.Join(", ", astrSort)
        End If
        CreateSelect = New System.Data.SqlClient.SqlCommand(strSql, scConnection, stTransaction)
        CreateSelect.CommandTimeout = SQLTIMEOUT
        If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then
            CreateSelect.Parameters.AddRange(aspParams)
        End If
        Return CreateSelect
    End Function

    ''' <summary>
    ''' The Add order here fixes the indexes that SetParamsInsert writes to.
    ''' </summary>
    Protected Shared Function CreateInsert(scConnection As System.Data.SqlClient.SqlConnection, stTransaction As System.Data.SqlClient.SqlTransaction) As System.Data.SqlClient.SqlCommand
        Dim strSql As String = "INSERT INTO [PosSpecials] ([SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled])
VALUES (@SpecialID, @SpecialName, @SpecialTotal, @SpecialEnabled)"
        Dim scCommand As New System.Data.SqlClient.SqlCommand(strSql, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }
        scCommand.Parameters.Add("@SpecialID", System.Data.SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@SpecialName", System.Data.SqlDbType.VarChar)
        scCommand.Parameters.Add("@SpecialTotal", System.Data.SqlDbType.Money)
        scCommand.Parameters.Add("@SpecialEnabled", System.Data.SqlDbType.Bit)
        Return scCommand
    End Function

    ''' <summary>
    ''' SpecialID appears only in the WHERE clause, so this UPDATE never changes the key itself.
    ''' </summary>
    Protected Shared Function CreateUpdate(scConnection As System.Data.SqlClient.SqlConnection, stTransaction As System.Data.SqlClient.SqlTransaction) As System.Data.SqlClient.SqlCommand
        Dim strSql As String = "UPDATE [PosSpecials]
SET [SpecialName] = @SpecialName, [SpecialTotal] = @SpecialTotal, [SpecialEnabled] = @SpecialEnabled
WHERE ([SpecialID] = @SpecialID)"
        Dim scCommand As New System.Data.SqlClient.SqlCommand(strSql, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }
        scCommand.Parameters.Add("@SpecialID", System.Data.SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@SpecialName", System.Data.SqlDbType.VarChar)
        scCommand.Parameters.Add("@SpecialTotal", System.Data.SqlDbType.Money)
        scCommand.Parameters.Add("@SpecialEnabled", System.Data.SqlDbType.Bit)
        Return scCommand
    End Function

    ''' <summary>
    ''' Parameter 0 is the key that SetParamsDelete fills.
    ''' </summary>
    Protected Shared Function CreateDelete(scConnection As System.Data.SqlClient.SqlConnection, stTransaction As System.Data.SqlClient.SqlTransaction) As System.Data.SqlClient.SqlCommand
        Dim strSql As String = "DELETE FROM [PosSpecials]
WHERE [SpecialID] = @SpecialID"
        Dim scCommand As New System.Data.SqlClient.SqlCommand(strSql, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }
        scCommand.Parameters.Add("@SpecialID", System.Data.SqlDbType.UniqueIdentifier)
        Return scCommand
    End Function

    ''' <summary>
    ''' Builds one batch: a MERGE from #Source into PosSpecials whose OUTPUT rows are collected in a
    ''' table variable and returned by the final SELECT. The caller therefore reads a single result
    ''' set of action and record index. Rows match when their SpecialIDs are equal or both NULL.
    ''' </summary>
    Protected Shared Function CreateBulkMerge(blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, astrPartitionFields As String(), scConnection As System.Data.SqlClient.SqlConnection, stTransaction As System.Data.SqlClient.SqlTransaction) As System.Data.SqlClient.SqlCommand
        Dim strSql As String = "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);
MERGE INTO [PosSpecials] AS d
USING [#Source] AS s
ON (((d.[SpecialID] IS NOT NULL AND s.[SpecialID] IS NOT NULL AND d.[SpecialID] = s.[SpecialID]) OR (d.[SpecialID] IS NULL AND s.[SpecialID] IS NULL)))
"
        ' Partition fields are added to the ON condition as equalities between target and source
        ' columns, with the names escaped by EscapeSqlName.
        If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
            strSql &= "AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField) "d." & EscapeSqlName(strField) & " = s." & EscapeSqlName(strField)).ToArray) & ")" & vbNewLine
        End If
        If blnInsert Then
            strSql &= "WHEN NOT MATCHED BY TARGET" & vbNewLine
            strSql &= "    THEN INSERT ([SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled])" & vbNewLine
            strSql &= "    VALUES (s.[SpecialID], s.[SpecialName], s.[SpecialTotal], s.[SpecialEnabled])" & vbNewLine
        End If
        ' With partition fields, the delete branch removes only target rows whose partition
        ' columns equal @ parameters of the same names, and the caller must add those parameters
        ' to the command. Without partition fields, every unmatched target row is deleted.
        If blnDelete Then
            If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
                strSql &= "WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField) "d." & EscapeSqlName(strField) & " = @" & strField).ToArray) & ")" & vbNewLine
            Else
                strSql &= "WHEN NOT MATCHED BY SOURCE" & vbNewLine
            End If
            strSql &= "    THEN DELETE" & vbNewLine
        End If
        If blnUpdate Then
            ' A matched row is updated only when its uploaded __MODIFIED__ flag is 1. Matched rows
            ' whose flag is 0 produce no action and no output row.
            strSql &= "WHEN MATCHED AND " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & vbNewLine
            strSql &= "    THEN UPDATE SET d.[SpecialName] = s.[SpecialName], d.[SpecialTotal] = s.[SpecialTotal], d.[SpecialEnabled] = s.[SpecialEnabled]" & vbNewLine
        End If
        ' For a deleted row there is no source row, so its recorded index is NULL. ProcessMerge
        ' counts only the action column.
        strSql &= "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbNewLine
        strSql &= "SELECT * FROM @Output"
        Return New System.Data.SqlClient.SqlCommand(strSql, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }
    End Function

    ''' <summary>
    ''' Deletes each PosSpecials row that matches a #Source ID, using the same equal-or-both-NULL
    ''' rule as the MERGE.
    ''' </summary>
    Protected Shared Function CreateBulkDelete(scConnection As System.Data.SqlClient.SqlConnection, stTransaction As System.Data.SqlClient.SqlTransaction) As System.Data.SqlClient.SqlCommand
        Dim strSql As String = "DELETE d
FROM [PosSpecials] d
INNER JOIN [#Source] s ON (((d.[SpecialID] IS NOT NULL AND s.[SpecialID] IS NOT NULL AND d.[SpecialID] = s.[SpecialID]) OR (d.[SpecialID] IS NULL AND s.[SpecialID] IS NULL)))"
        Return New System.Data.SqlClient.SqlCommand(strSql, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }
    End Function

    ''' <summary>
    ''' Doubles any closing bracket so the name stays one quoted identifier; for example, a]b
    ''' becomes [a]]b].
    ''' </summary>
    Protected Shared Function EscapeSqlName(strName As String) As String
        Return "[" & strName.Replace("]", "]]") & "]"
    End Function

    ''' <summary>
    ''' Counts of MERGE actions. Total is computed once in the constructor as the sum of the three
    ''' counts and does not follow later changes to the other fields.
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
    ''' Same unfiltered count as GetCount, with the scalar awaited.
    ''' </summary>
    Public Shared Async Function GetCountAsync(scConnection As System.Data.SqlClient.SqlConnection, Optional stTransaction As System.Data.SqlClient.SqlTransaction = Nothing) As Threading.Tasks.Task(Of Integer)
        Using cmdCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return Await LoadFromScalarAsync(cmdCommand)
        End Using
    End Function

    Public Shared Async Function LoadAllAsync(scConnection As System.Data.SqlClient.SqlConnection, Optional stTransaction As System.Data.SqlClient.SqlTransaction = Nothing) As Threading.Tasks.Task(Of List(Of DbPcsPosSpecial))
        Using cmdCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return Await LoadFromCommandListAsync(cmdCommand)
        End Using
    End Function

    Public Shared Async Function LoadByIDAsync(gSpecialID As System.Guid, scConnection As System.Data.SqlClient.SqlConnection, Optional stTransaction As System.Data.SqlClient.SqlTransaction = Nothing) As Threading.Tasks.Task(Of DbPcsPosSpecial)
        Using cmdCommand = CreateSelect({"[SpecialID] = @SpecialID"}, {
                CreateParam("@SpecialID", System.Data.SqlDbType.UniqueIdentifier, gSpecialID)
            }, Nothing, scConnection, stTransaction)
            Return Await LoadFromCommandAsync(cmdCommand)
        End Using
    End Function

    ''' <summary>
    ''' Mirrors Save. The flags are cleared only after the awaited command completes, so a failed
    ''' call leaves the record's state unchanged.
    ''' </summary>
    Public Async Function SaveAsync(scConnection As System.Data.SqlClient.SqlConnection, Optional stTransaction As System.Data.SqlClient.SqlTransaction = Nothing) As Threading.Tasks.Task
        If m_blnIsNew Then
            Using cmdCommand = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(cmdCommand)
                Await cmdCommand.ExecuteNonQueryAsync()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        ElseIf m_blnIsDirty Then
            Using cmdCommand = CreateUpdate(scConnection, stTransaction)
                SetParamsUpdate(cmdCommand)
                Await cmdCommand.ExecuteNonQueryAsync()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        End If
    End Function

    Public Async Function DeleteAsync(scConnection As System.Data.SqlClient.SqlConnection, Optional stTransaction As System.Data.SqlClient.SqlTransaction = Nothing) As Threading.Tasks.Task
        If Not m_blnIsNew Then
            Using cmdCommand = CreateDelete(scConnection, stTransaction)
                SetParamsDelete(cmdCommand)
                Await cmdCommand.ExecuteNonQueryAsync()
            End Using
        End If
    End Function

    ''' <summary>
    ''' Same filter as the synchronous bulk Save: only new or dirty records go to the merge, and
    ''' deletes are off.
    ''' </summary>
    Public Shared Async Function SaveAsync(lstRecords As List(Of DbPcsPosSpecial), scConnection As System.Data.SqlClient.SqlConnection, Optional stTransaction As System.Data.SqlClient.SqlTransaction = Nothing) As Threading.Tasks.Task(Of Changes)

        Dim lstDirtyOrNew As New LinkedList(Of DbPcsPosSpecial)
        For Each tRecord In lstRecords
            If tRecord.m_blnIsNew OrElse tRecord.m_blnIsDirty Then
                lstDirtyOrNew.AddLast(tRecord)
            End If
        Next
        Return Await BulkMergeAsync(lstDirtyOrNew.ToArray, True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' As with Sync, rows missing from the list are deleted, and an empty list clears the table.
    ''' </summary>
    Public Shared Async Function SyncAsync(lstRecords As List(Of DbPcsPosSpecial), scConnection As System.Data.SqlClient.SqlConnection, Optional stTransaction As System.Data.SqlClient.SqlTransaction = Nothing) As Threading.Tasks.Task(Of Changes)
        Return Await BulkMergeAsync(lstRecords.ToArray, True, True, True, scConnection, stTransaction)
    End Function

    Public Shared Async Function DeleteAsync(lstRecords As List(Of DbPcsPosSpecial), scConnection As System.Data.SqlClient.SqlConnection, Optional stTransaction As System.Data.SqlClient.SqlTransaction = Nothing) As Threading.Tasks.Task(Of Integer)
        Return Await BulkDeleteAsync(lstRecords.ToArray, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Follows BulkMerge step for step. The drop in the Finally runs synchronously through
    ''' DropSourceTempTable. chChanges is set only when the MERGE completes, which is the only path
    ''' that reaches the Return.
    ''' </summary>
    Protected Shared Async Function BulkMergeAsync(atRecords As DbPcsPosSpecial(), blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As System.Data.SqlClient.SqlConnection, stTransaction As System.Data.SqlClient.SqlTransaction) As Threading.Tasks.Task(Of Changes)
        Dim ceExcp As Exception = Nothing
        Dim chChanges As Changes
        Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)
        Try

            Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)
            Using scMerge = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                chChanges = Await ProcessMergeAsync(atRecords, scMerge, scConnection, stTransaction)
            End Using

        Catch ex As Exception
            ceExcp = ex
        Finally
            If ceExcp Is Nothing OrElse stTransaction Is Nothing Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try
        If ceExcp IsNot Nothing Then

            Throw ceExcp
        Else

            For Each tRecord In atRecords
                tRecord.m_blnIsNew = False
                tRecord.m_blnIsDirty = False
            Next
        End If
        Return chChanges
    End Function

    ''' <summary>
    ''' Async twin of BulkDelete. The Return inside the Try still runs the Finally, so the temp
    ''' table is dropped before the count is returned.
    ''' </summary>
    Protected Shared Async Function BulkDeleteAsync(atRecords As DbPcsPosSpecial(), scConnection As System.Data.SqlClient.SqlConnection, stTransaction As System.Data.SqlClient.SqlTransaction) As Threading.Tasks.Task(Of Integer)
        Dim ceExcp As Exception = Nothing
        Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)
        Try
            Dim dtSource As System.Data.DataTable
            Dim drRow As System.Data.DataRow

            dtSource = CreateBulkDeleteTable()
            Try

                For Each tRecord In atRecords
                    drRow = dtSource.NewRow
                    tRecord.SetRowDelete(drRow)
                    dtSource.Rows.Add(drRow)
                Next

                Using sbcUpload As New System.Data.SqlClient.SqlBulkCopy(scConnection, Data.SqlClient.SqlBulkCopyOptions.Default, stTransaction)
                    sbcUpload.DestinationTableName = "#Source"

                    For Each aColumn As System.Data.DataColumn In dtSource.Columns
                        sbcUpload.ColumnMappings.Add(New SqlClient.SqlBulkCopyColumnMapping(aColumn.ColumnName, aColumn.ColumnName))
                    Next
                    Await sbcUpload.WriteToServerAsync(dtSource)
                End Using
            Finally
                If dtSource IsNot Nothing Then
                    CType(dtSource, IDisposable).Dispose()
                End If
            End Try
            Using scDelete = CreateBulkDelete(scConnection, stTransaction)
                Return Await scDelete.ExecuteNonQueryAsync()
            End Using
        Catch ex As Exception
            ceExcp = ex
        Finally
            If ceExcp Is Nothing OrElse stTransaction Is Nothing Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try
        If ceExcp IsNot Nothing Then

            Throw ceExcp
        End If
    End Function

    ''' <summary>
    ''' Same counting as ProcessMerge, but reads the output rows asynchronously.
    ''' </summary>
    Protected Shared Async Function ProcessMergeAsync(atRecords As DbPcsPosSpecial(), scMerge As System.Data.SqlClient.SqlCommand, scConnection As System.Data.SqlClient.SqlConnection, stTransaction As System.Data.SqlClient.SqlTransaction) As Threading.Tasks.Task(Of Changes)
        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer
        Using drReader = Await scMerge.ExecuteReaderAsync
            Try
                While Await drReader.ReadAsync()
                    Select Case CType(drReader(0), String).ToLowerInvariant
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
    ''' Async twin of UploadMergeRecordsToTemp. The DataTable is disposed once the awaited copy
    ''' finishes or fails.
    ''' </summary>
    Protected Shared Async Function UploadMergeRecordsToTempAsync(atRecords As DbPcsPosSpecial(), scConnection As System.Data.SqlClient.SqlConnection, stTransaction As System.Data.SqlClient.SqlTransaction) As Threading.Tasks.Task
        Dim dtSource As System.Data.DataTable
        Dim drRow As System.Data.DataRow
        dtSource = CreateBulkMergeTable()
        Try

            For Each tRecord In atRecords
                drRow = dtSource.NewRow
                tRecord.SetRowMerge(drRow)
                dtSource.Rows.Add(drRow)
            Next
            Using sbcUpload As New System.Data.SqlClient.SqlBulkCopy(scConnection, Data.SqlClient.SqlBulkCopyOptions.Default, stTransaction)
                sbcUpload.DestinationTableName = "#Source"
                For Each aColumn As System.Data.DataColumn In dtSource.Columns
                    sbcUpload.ColumnMappings.Add(New SqlClient.SqlBulkCopyColumnMapping(aColumn.ColumnName, aColumn.ColumnName))
                Next

                Await sbcUpload.WriteToServerAsync(dtSource)
            End Using
        Finally
            If dtSource IsNot Nothing Then
                CType(dtSource, IDisposable).Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Must complete before the upload starts, and uses the same table layout as
    ''' CreateMergeSourceTempTable.
    ''' </summary>
    Protected Shared Async Function CreateMergeSourceTempTableAsync(scConnection As System.Data.SqlClient.SqlConnection, stTransaction As System.Data.SqlClient.SqlTransaction) As Threading.Tasks.Task
        Dim strSql As String = "CREATE TABLE [#Source] ([SpecialID] UNIQUEIDENTIFIER, [SpecialName] VARCHAR(MAX), [SpecialTotal] MONEY, [SpecialEnabled] BIT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
        Using scCommand As New System.Data.SqlClient.SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Creates the ID-only #Source used by BulkDeleteAsync.
    ''' </summary>
    Protected Shared Async Function CreateDeleteSourceTempTableAsync(scConnection As System.Data.SqlClient.SqlConnection, stTransaction As System.Data.SqlClient.SqlTransaction) As Threading.Tasks.Task
        Dim strSql As String = "CREATE TABLE [#Source] ([SpecialID] UNIQUEIDENTIFIER)"
        Using scCommand As New System.Data.SqlClient.SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Drops #Source by awaiting the command rather than blocking.
    ''' </summary>
    Protected Shared Async Function DropSourceTempTableAsync(scConnection As System.Data.SqlClient.SqlConnection, stTransaction As System.Data.SqlClient.SqlTransaction) As Threading.Tasks.Task
        Dim strSql As String = "DROP TABLE [#Source]"
        Using scCommand As New System.Data.SqlClient.SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    Protected Shared Async Function LoadFromScalarAsync(scCommand As System.Data.SqlClient.SqlCommand) As Threading.Tasks.Task(Of Object)
        Return Await scCommand.ExecuteScalarAsync()
    End Function

    ''' <summary>
    ''' Like LoadFromCommand: reads at most one row and returns Nothing when there is none.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandAsync(scCommand As System.Data.SqlClient.SqlCommand) As Threading.Tasks.Task(Of DbPcsPosSpecial)
        Dim tRecord As DbPcsPosSpecial = Nothing
        Using drReader = Await scCommand.ExecuteReaderAsync()
            Try
                If Await drReader.ReadAsync() Then
                    tRecord = New DbPcsPosSpecial(drReader)
                End If
            Finally
                drReader.Close()
            End Try
        End Using
        Return tRecord
    End Function

    ''' <summary>
    ''' Like LoadFromCommandList: an empty result gives an empty list.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandListAsync(scCommand As System.Data.SqlClient.SqlCommand) As Threading.Tasks.Task(Of List(Of DbPcsPosSpecial))
        Dim lstRecords As New List(Of DbPcsPosSpecial)

        Using drReader = Await scCommand.ExecuteReaderAsync()
            Try
                While Await drReader.ReadAsync()
                    lstRecords.Add(New DbPcsPosSpecial(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using
        Return lstRecords
    End Function
End Class
