' Maps rows of the [PosProductAddons] table to change-tracked objects and writes them back one at
' a time or in bulk. Single-row reads build SELECT commands and construct instances from a data
' reader. Single-row writes choose INSERT or UPDATE from the new and dirty flags. Bulk writes
' upload records into a session temp table [#Source] with SqlBulkCopy, run one MERGE or join
' DELETE against it, and then drop it. Every synchronous operation has an Async twin built from
' the same command factories.
Imports System.ComponentModel

Public Class DbPcsPosProductAddon
    Implements INotifyPropertyChanged

    ' Events
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ' Constants
    Public Const SQLTIMEOUT As Integer = 30
    ''' <summary>
    ''' Name of the extra column that carries each record's dirty flag into [#Source]. The MERGE
    ''' updates only matched rows where this column is 1. It must match the column names used in
    ''' CreateMergeSourceTempTable and CreateBulkMergeTable.
    ''' </summary>
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__" 'Internal field added as bulk merge target records' modified flag

    ' Fields
    Private m_gPosProductAddonID As Guid
    ''' <summary>
    ''' Holds the mapped column value. Only the reader constructors and the property setters assign
    ''' it.
    ''' </summary>
    Private m_strPosProductAddonName As String
    Private m_strProductCode As String
    Private m_intPosProductAddonOrder As Integer
    Private m_strProductCodeAddon As String
    ''' <summary>
    ''' True only for instances made by the parameterless constructor. It makes Save insert instead
    ''' of update and makes Delete do nothing. A successful Save or BulkMerge clears it.
    ''' </summary>
    Private m_blnIsNew As Boolean
    ''' <summary>
    ''' Set by every setter except PosProductAddonID when a value actually changes. It decides
    ''' whether Save issues an UPDATE, and it travels to [#Source] as the __MODIFIED__ bit.
    ''' </summary>
    Private m_blnIsDirty As Boolean
    ''' <summary>
    ''' Bracket-escaped column names, in the same order CreateSelect lists them and the positional
    ''' reader constructor reads them.
    ''' </summary>
    Public Shared ReadOnly EscapedSelectFields As String() = {"[PosProductAddonID]", "[PosProductAddonName]", "[ProductCode]", "[PosProductAddonOrder]", "[ProductCodeAddon]"}

    ' Properties
    Public Property PosProductAddonID As Guid
        Get
            Return m_gPosProductAddonID
        End Get
        Set(ByVal gValue As Guid)
            ' The ID setter raises PropertyChanged but does not set m_blnIsDirty. A changed ID
            ' alone therefore makes neither Save nor the bulk Save send an update.
            If Not Object.Equals(m_gPosProductAddonID, gValue) Then
                m_gPosProductAddonID = gValue
                RaisePropertyChanged("PosProductAddonID")
            End If
        End Set
    End Property

    Public Property PosProductAddonName As String
        Get
            Return m_strPosProductAddonName
        End Get
        Set(ByVal strValue As String)
            ' Object.Equals compares string contents, so assigning an equal value marks nothing
            ' dirty and raises no event. The other value setters follow the same rule.
            If Not Object.Equals(m_strPosProductAddonName, strValue) Then
                m_strPosProductAddonName = strValue
                m_blnIsDirty = True
                RaisePropertyChanged("PosProductAddonName")
            End If
        End Set
    End Property

    Public Property ProductCode As String
        Get
            Return m_strProductCode
        End Get
        Set(ByVal strValue As String)
            If Not Object.Equals(m_strProductCode, strValue) Then
                m_strProductCode = strValue
                m_blnIsDirty = True
                RaisePropertyChanged("ProductCode")
            End If
        End Set
    End Property

    Public Property PosProductAddonOrder As Integer
        Get
            Return m_intPosProductAddonOrder
        End Get
        Set(ByVal intValue As Integer)
            If Not Object.Equals(m_intPosProductAddonOrder, intValue) Then
                m_intPosProductAddonOrder = intValue
                m_blnIsDirty = True
                RaisePropertyChanged("PosProductAddonOrder")
            End If
        End Set
    End Property

    Public Property ProductCodeAddon As String
        Get
            Return m_strProductCodeAddon
        End Get
        Set(ByVal strValue As String)
            If Not Object.Equals(m_strProductCodeAddon, strValue) Then
                m_strProductCodeAddon = strValue
                m_blnIsDirty = True
                RaisePropertyChanged("ProductCodeAddon")
            End If
        End Set
    End Property

    ' Constructors
    Public Sub New()
        ' A fresh GUID is generated client-side so the record has a key before it is inserted.
        ' m_blnIsNew makes the first Save an INSERT.
        Me.m_gPosProductAddonID = Guid.NewGuid()
        m_blnIsNew = True
    End Sub

    ''' <summary>
    ''' Reads columns by position 0 to 4, which matches the column order CreateSelect emits.
    ''' m_blnIsNew and m_blnIsDirty stay False, so a loaded record is only written back after a
    ''' setter changes it. Each column value must be implicitly convertible to its field's type.
    ''' </summary>
    Protected Sub New(ByVal drReader As SqlClient.SqlDataReader)
        Me.m_gPosProductAddonID = drReader(0)
        Me.m_strPosProductAddonName = drReader(1)
        Me.m_strProductCode = drReader(2)
        Me.m_intPosProductAddonOrder = drReader(3)
        Me.m_strProductCodeAddon = drReader(4)
    End Sub

    ''' <summary>
    ''' Reads columns at the positions found by Ordinals, so the reader can come from any query
    ''' whose column order differs. A field whose ordinal is -1 was not found in the result set and
    ''' keeps its default: Nothing for strings, 0 for the order, Guid.Empty for the ID.
    ''' </summary>
    Public Sub New(ByVal drReader As SqlClient.SqlDataReader,  ByVal oOrdinals As Ordinals)
        If oOrdinals.FieldPosProductAddonID > -1 Then _
            Me.m_gPosProductAddonID = drReader(oOrdinals.FieldPosProductAddonID)
        If oOrdinals.FieldPosProductAddonName > -1 Then _
            Me.m_strPosProductAddonName = drReader(oOrdinals.FieldPosProductAddonName)
        If oOrdinals.FieldProductCode > -1 Then _
            Me.m_strProductCode = drReader(oOrdinals.FieldProductCode)
        If oOrdinals.FieldPosProductAddonOrder > -1 Then _
            Me.m_intPosProductAddonOrder = drReader(oOrdinals.FieldPosProductAddonOrder)
        If oOrdinals.FieldProductCodeAddon > -1 Then _
            Me.m_strProductCodeAddon = drReader(oOrdinals.FieldProductCodeAddon)
    End Sub

    ' Methods
    Protected Sub RaisePropertyChanged(ByVal strPropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))
    End Sub

    ''' <summary>
    ''' Fills parameters by index, so it depends on CreateInsert adding them in the order ID, name,
    ''' code, order, addon.
    ''' </summary>
    Protected Sub SetParamsInsert(ByVal scCommand As SqlClient.SqlCommand)
        scCommand.Parameters(0).Value = Me.m_gPosProductAddonID
        scCommand.Parameters(1).Value = Me.m_strPosProductAddonName
        scCommand.Parameters(2).Value = Me.m_strProductCode
        scCommand.Parameters(3).Value = Me.m_intPosProductAddonOrder
        scCommand.Parameters(4).Value = Me.m_strProductCodeAddon
    End Sub

    ''' <summary>
    ''' Uses the same index order as CreateUpdate's Parameters.Add calls. SQL binds by parameter
    ''' name, so the order of placeholders in the UPDATE text does not matter.
    ''' </summary>
    Protected Sub SetParamsUpdate(ByVal scCommand As SqlClient.SqlCommand)
        scCommand.Parameters(0).Value = Me.m_gPosProductAddonID
        scCommand.Parameters(1).Value = Me.m_strPosProductAddonName
        scCommand.Parameters(2).Value = Me.m_strProductCode
        scCommand.Parameters(3).Value = Me.m_intPosProductAddonOrder
        scCommand.Parameters(4).Value = Me.m_strProductCodeAddon
    End Sub

    Protected Sub SetParamsDelete(ByVal scCommand As SqlClient.SqlCommand)
        scCommand.Parameters(0).Value = Me.m_gPosProductAddonID
    End Sub

    ''' <summary>
    ''' Column indexes 0 to 5 follow CreateBulkMergeTable's column order. Index 5 is the modified
    ''' flag column.
    ''' </summary>
    Protected Sub SetRowMerge(ByVal drRow As DataRow)
        drRow(0) = Me.m_gPosProductAddonID
        drRow(1) = Me.m_strPosProductAddonName
        drRow(2) = Me.m_strProductCode
        drRow(3) = Me.m_intPosProductAddonOrder
        drRow(4) = Me.m_strProductCodeAddon
        ' A record that is new but never edited uploads 0 here. If its ID already exists in the
        ' target, the MERGE then neither inserts nor updates it.
        drRow(5) = Me.m_blnIsDirty
    End Sub

    ''' <summary>
    ''' Only the key is needed. CreateBulkDelete joins on this one column.
    ''' </summary>
    Protected Sub SetRowDelete(ByVal drRow As DataRow)
        drRow(0) = Me.m_gPosProductAddonID
    End Sub

    ''' <summary>
    ''' ExecuteScalar's COUNT(*) result comes back as Object and is converted implicitly to Integer
    ''' on return.
    ''' </summary>
    Public Shared Function GetCount(ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Integer
        Using scmCommand As SqlClient.SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromScalar(scmCommand)
        End Using
    End Function

    Public Shared Function LoadAll(ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As List(Of DbPcsPosProductAddon)
        Using scmCommand As SqlClient.SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scmCommand)
        End Using
    End Function

    ''' <summary>
    ''' Passes a single WHERE clause and a typed uniqueidentifier parameter. LoadFromCommand returns
    ''' Nothing when no row has this ID.
    ''' </summary>
    Public Shared Function LoadByID(ByVal gPosProductAddonID As Guid, ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As DbPcsPosProductAddon
        Using scmCommand As SqlClient.SqlCommand = CreateSelect( _
         New String() { _
            "[PosProductAddonID] = @PosProductAddonID" _
         }, New SqlClient.SqlParameter() { _
            CreateParam("@PosProductAddonID", SqlDbType.UniqueIdentifier, gPosProductAddonID) _
         }, Nothing, scConnection, stTransaction)
            Return LoadFromCommand(scmCommand)
        End Using
    End Function

    ''' <summary>
    ''' New records are inserted. Existing records are updated only if dirty, and otherwise nothing
    ''' runs. The flags are cleared only after ExecuteNonQuery returns, so a failed command leaves
    ''' them as they were and Save can be retried.
    ''' </summary>
    Public Sub Save(ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing)
        If Me.m_blnIsNew Then
            Using scmCommand As SqlClient.SqlCommand = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scmCommand)
                scmCommand.ExecuteNonQuery()
                Me.m_blnIsNew = False
                Me.m_blnIsDirty = False
            End Using
        ElseIf Me.m_blnIsDirty Then
            ' The UPDATE matches on PosProductAddonID. An object whose ID was changed after
            ' loading therefore updates the row carrying the new ID, if one exists.
            Using scmCommand As SqlClient.SqlCommand = CreateUpdate(scConnection, stTransaction)
                SetParamsUpdate(scmCommand)
                scmCommand.ExecuteNonQuery()
                Me.m_blnIsNew = False
                Me.m_blnIsDirty = False
            End Using
        End If
    End Sub

    Public Sub Delete(ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing)
        ' A record that was never saved has no row to remove, so no command is sent. The flags are
        ' left untouched after a delete.
        If Not m_blnIsNew Then
            Using scmCommand As SqlClient.SqlCommand = CreateDelete(scConnection, stTransaction)
                SetParamsDelete(scmCommand)
                scmCommand.ExecuteNonQuery()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Sends only records that are new or dirty, in list order. The arguments to BulkMerge turn on
    ''' insert and update but not delete, so target rows missing from the list survive. An empty
    ''' selection still creates, fills and drops the temp table and returns all-zero Changes.
    ''' </summary>
    Public Shared Function Save(ByVal lstRecords As List(Of DbPcsPosProductAddon), ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Changes
        Dim llRecords As New LinkedList(Of DbPcsPosProductAddon)
        For Each oRecord As DbPcsPosProductAddon In lstRecords
            If oRecord.m_blnIsNew OrElse _
             oRecord.m_blnIsDirty Then
                llRecords.AddLast(oRecord)
            End If
        Next
        ' The three flags are insert, update and delete, in the order CreateBulkMerge takes them.
        Return BulkMerge(llRecords.ToArray(), True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Uploads every record and enables deletion, so any target row whose ID is not in the list is
    ''' removed from the whole table. For example, with target rows A, B, C and a list of dirty A
    ''' and new D, the result is 1 update, 1 insert and 2 deletes, for Changes with a Total of 4. An
    ''' empty list deletes every row.
    ''' </summary>
    Public Shared Function Sync(ByVal lstRecords As List(Of DbPcsPosProductAddon), ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Changes
        Return BulkMerge(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Deletes target rows whose IDs match the records' IDs, regardless of their new or dirty
    ''' flags. It returns the row count reported by the DELETE.
    ''' </summary>
    Public Shared Function Delete(lstRecords As List(Of DbPcsPosProductAddon), ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Integer
        Return BulkDelete(lstRecords.ToArray(), scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Steps run in a fixed order: create [#Source], bulk-copy the records, run the MERGE, count
    ''' its output, then drop the table. The exception is captured rather than left to propagate so
    ''' the drop decision can be made before it is rethrown. Record flags are reset only after
    ''' success.
    ''' </summary>
    Protected Shared Function BulkMerge(ByVal atRecords As DbPcsPosProductAddon(), ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As Changes
        Dim oChanges As Changes
        Dim oException As Exception = Nothing
        ' Runs outside the Try, so a failure creating the table skips the drop and propagates
        ' directly.
        CreateMergeSourceTempTable(scConnection, stTransaction)
        Try
            UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)

            Using scmMerge As SqlClient.SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                oChanges = ProcessMerge(atRecords, scmMerge, scConnection, stTransaction)
            End Using
        Catch ex As Exception
            oException = ex
        Finally
            ' The table is dropped after success, or after failure when no transaction was
            ' supplied. When a failure happens inside the caller's transaction, no drop is
            ' attempted.
            If oException Is Nothing OrElse _
             stTransaction Is Nothing Then _
                DropSourceTempTable(scConnection, stTransaction)
        End Try
        If oException IsNot Nothing Then _
            Throw oException
        ' Every uploaded record now counts as stored and clean, including matched records that the
        ' MERGE left unchanged because their flag was 0.
        For Each oRecord As DbPcsPosProductAddon In atRecords
            oRecord.m_blnIsNew = False
            oRecord.m_blnIsDirty = False
        Next
        Return oChanges
    End Function

    ''' <summary>
    ''' Follows the same create, upload, execute, drop sequence as BulkMerge, but with a one-column
    ''' [#Source] holding only IDs. The Return inside the Try still runs the Finally, so the temp
    ''' table is dropped on success.
    ''' </summary>
    Protected Shared Function BulkDelete(ByVal atRecords As DbPcsPosProductAddon(), ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As Integer
        Dim oException As Exception = Nothing
        CreateDeleteSourceTempTable(scConnection, stTransaction)
        Try
            Using oTable As DataTable = CreateBulkDeleteTable()
                Dim oRow As DataRow
                For Each dbRecord As DbPcsPosProductAddon In atRecords
                    oRow = oTable.NewRow()
                    dbRecord.SetRowDelete(oRow)
                    oTable.Rows.Add(oRow)
                Next
                ' Mapping by column name instead of position makes the copy independent of the
                ' temp table's column order.
                Using oBulkCopy As New SqlClient.SqlBulkCopy(scConnection, SqlClient.SqlBulkCopyOptions.Default, stTransaction)
                    oBulkCopy.DestinationTableName = "#Source"
                    For Each oColumn As DataColumn In oTable.Columns
                        oBulkCopy.ColumnMappings.Add(New SqlClient.SqlBulkCopyColumnMapping(oColumn.ColumnName, oColumn.ColumnName))
                    Next
                    oBulkCopy.WriteToServer(oTable)
                End Using
            End Using
            ' The join deletes each target row whose ID equals an uploaded ID. Duplicate IDs in
            ' the input do not delete a row twice.
            Using scmDelete As SqlClient.SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                Return scmDelete.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            oException = ex
        Finally
            If oException Is Nothing OrElse _
             stTransaction Is Nothing Then _
                DropSourceTempTable(scConnection, stTransaction)
        End Try
        If oException IsNot Nothing Then _
            Throw oException
    End Function

    ''' <summary>
    ''' Reads the rows that CreateBulkMerge's final SELECT returns, one per affected row. It tallies
    ''' them by the MERGE action name. For example, output rows INSERT, UPDATE, INSERT give
    ''' Changes(2, 1, 0) with a Total of 3.
    ''' </summary>
    Protected Shared Function ProcessMerge(ByVal atRecords As DbPcsPosProductAddon(), ByVal scMerge As SqlClient.SqlCommand, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As Changes
        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer
        Using drResults As SqlClient.SqlDataReader = scMerge.ExecuteReader()
            Try
                While drResults.Read()
                    ' $action yields upper-case words. They are lowered so the comparison does not
                    ' depend on case, and any other value is ignored.
                    Select Case CStr(drResults(0)).ToLowerInvariant()
                        Case "insert"
                            intInserted += 1
                        Case "update"
                            intUpdated += 1
                        Case "delete"
                            intDeleted += 1
                    End Select
                End While
            Finally
                drResults.Close()
            End Try
        End Using
        Return New Changes(intInserted, intUpdated, intDeleted)
    End Function

    ''' <summary>
    ''' Builds an in-memory DataTable with one row per record through SetRowMerge, then streams it
    ''' into [#Source] on the same connection and transaction. The temp table must already exist.
    ''' </summary>
    Protected Shared Sub UploadMergeRecordsToTemp(ByVal atRecords As DbPcsPosProductAddon(), ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction)
        Using oTable As DataTable = CreateBulkMergeTable()
            Dim oRow As DataRow
            For Each oRecord As DbPcsPosProductAddon In atRecords
                oRow = oTable.NewRow()
                oRecord.SetRowMerge(oRow)
                oTable.Rows.Add(oRow)
            Next
            Using oBulkCopy As New SqlClient.SqlBulkCopy(scConnection, SqlClient.SqlBulkCopyOptions.Default, stTransaction)
                oBulkCopy.DestinationTableName = "#Source"
                ' [__RecordIndex__] has no DataTable column, so it gets no mapping and the server
                ' fills it from its IDENTITY.
                For Each oColumn As DataColumn In oTable.Columns
                    oBulkCopy.ColumnMappings.Add(New SqlClient.SqlBulkCopyColumnMapping(oColumn.ColumnName, oColumn.ColumnName))
                Next
                oBulkCopy.WriteToServer(oTable)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Creates the session temp table that receives the uploaded records. [__RecordIndex__] numbers
    ''' the rows from 0 so the MERGE output can name the source row. [__MODIFIED__] is NOT NULL, so
    ''' each uploaded row must carry a flag.
    ''' </summary>
    Protected Shared Sub CreateMergeSourceTempTable(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction)
        Dim strQuery As String = _
         "CREATE TABLE [#Source] (" & _
         "[PosProductAddonID] UNIQUEIDENTIFIER, " & _
         "[PosProductAddonName] NVARCHAR(MAX), " & _
         "[ProductCode] VARCHAR(MAX), " & _
         "[PosProductAddonOrder] INT, " & _
         "[ProductCodeAddon] VARCHAR(MAX), " & _
         "[__RecordIndex__] BIGINT IDENTITY(0, 1), " & _
         "[__MODIFIED__] BIT NOT NULL" & _
         ")"
        Using scmCommand As New SqlClient.SqlCommand(strQuery, scConnection, stTransaction)
            scmCommand.CommandTimeout = SQLTIMEOUT
            scmCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Creates the single-key [#Source] used by the bulk delete. It shares the name with the merge
    ''' version, so only one of them can exist on a connection at a time.
    ''' </summary>
    Protected Shared Sub CreateDeleteSourceTempTable(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction)
        Dim strQuery As String = _
         "CREATE TABLE [#Source] (" & _
         "[PosProductAddonID] UNIQUEIDENTIFIER" & _
         ")"
        Using scmCommand As New SqlClient.SqlCommand(strQuery, scConnection, stTransaction)
            scmCommand.CommandTimeout = SQLTIMEOUT
            scmCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Removes [#Source]. It is called from Finally blocks after bulk operations, including the
    ''' async ones.
    ''' </summary>
    Protected Shared Sub DropSourceTempTable(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction)
        Dim strQuery As String = _
         "DROP TABLE [#Source]"
        Using scmCommand As New SqlClient.SqlCommand(strQuery, scConnection, stTransaction)
            scmCommand.CommandTimeout = SQLTIMEOUT
            scmCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Column names must equal the [#Source] column names, because SqlBulkCopy maps by name. Column
    ''' order must match the indexes written by SetRowMerge.
    ''' </summary>
    Protected Shared Function CreateBulkMergeTable() As DataTable
        Dim oTable As New DataTable("PosProductAddons")
        oTable.Columns.Add("PosProductAddonID", GetType(Guid))
        oTable.Columns.Add("PosProductAddonName", GetType(String))
        oTable.Columns.Add("ProductCode", GetType(String))
        oTable.Columns.Add("PosProductAddonOrder", GetType(Integer))
        oTable.Columns.Add("ProductCodeAddon", GetType(String))
        oTable.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        Return oTable
    End Function

    Protected Shared Function CreateBulkDeleteTable() As DataTable
        Dim oTable As New DataTable("PosProductAddons")
        oTable.Columns.Add("PosProductAddonID", GetType(Guid))
        Return oTable
    End Function

    ''' <summary>
    ''' Returns the first column of the first row, or Nothing when there are no rows.
    ''' </summary>
    Protected Shared Function LoadFromScalar(ByVal scCommand As SqlClient.SqlCommand) As Object
        Return scCommand.ExecuteScalar()
    End Function

    ''' <summary>
    ''' Takes the first row only. Any further rows are ignored, and an empty result gives Nothing.
    ''' The return inside the Try still closes the reader in the Finally.
    ''' </summary>
    Protected Shared Function LoadFromCommand(ByVal scCommand As SqlClient.SqlCommand) As DbPcsPosProductAddon
        Using drReader As SqlClient.SqlDataReader = scCommand.ExecuteReader()
            Try
                If drReader.Read() Then
                    Return New DbPcsPosProductAddon(drReader)
                End If
            Finally
                drReader.Close()
            End Try
        End Using
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds one instance per row with the positional constructor, so the command's columns must
    ''' be in CreateSelect's order. An empty result gives an empty list, not Nothing.
    ''' </summary>
    Protected Shared Function LoadFromCommandList(ByVal scCommand As SqlClient.SqlCommand) As List(Of DbPcsPosProductAddon)
        Dim lstRecords As New List(Of DbPcsPosProductAddon)
        Using drReader As SqlClient.SqlDataReader = scCommand.ExecuteReader()
            Try
                While drReader.Read()
                    lstRecords.Add(New DbPcsPosProductAddon(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using
        Return lstRecords
    End Function

    ''' <summary>
    ''' Creates a parameter with an explicit SQL type and sets its value in one expression, for use
    ''' in WHERE arrays.
    ''' </summary>
    Protected Shared Function CreateParam(ByVal strName As String, ByVal sdtType As SqlDbType, ByVal objValue As Object) As SqlClient.SqlParameter
        Return New SqlClient.SqlParameter(strName, sdtType) With {.Value = objValue}
    End Function

    ''' <summary>
    ''' The WHERE strings are inserted into the SQL as given, and the parameters they reference are
    ''' attached to the command.
    ''' </summary>
    Protected Shared Function CreateCount(ByVal astrWhere As String(), ByVal aspParams As SqlClient.SqlParameter(), ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        Dim strQuery As String = _
         "SELECT COUNT(*)" & vbCrLf & _
         "FROM [PosProductAddons]"
        ' Each condition is wrapped in parentheses and joined with AND. For example, {"a = 1", "b
        ' = 2"} becomes WHERE (a = 1) AND (b = 2).
        If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then _
            strQuery &= vbCrLf & "WHERE (" & String.Join(")" & vbCrLf & "AND (", astrWhere) & ")"
        Dim scmCommand As New SqlClient.SqlCommand(strQuery, scConnection, stTransaction)
        scmCommand.CommandTimeout = SQLTIMEOUT
        If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then _
            scmCommand.Parameters.AddRange(aspParams)
        Return scmCommand
    End Function

    Protected Shared Function CreateSelect(ByVal astrWhere As String(), ByVal aspParams As SqlClient.SqlParameter(), ByVal astrSort As String(), ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' The clauses are built in order: optional TOP, the fixed column list, WHERE, then ORDER BY.
    ''' The column order here is the one the positional constructor relies on.
    ''' </summary>
    Protected Shared Function CreateSelect(ByVal astrWhere As String(), ByVal aspParams As SqlClient.SqlParameter(), ByVal astrSort As String(), ByVal intLimit As Integer, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        Dim strQuery As String
        ' A negative limit, which the shorter overload passes as -1, means no TOP. A limit of 0 or
        ' more produces TOP (n), for example TOP (10).
        If intLimit < 0 Then
            strQuery = "SELECT "
        Else
            strQuery = "SELECT TOP (" & intLimit & ") "
        End If
        strQuery &= _
         "[PosProductAddonID], " & _
         "[PosProductAddonName], " & _
         "[ProductCode], " & _
         "[PosProductAddonOrder], " & _
         "[ProductCodeAddon]" & vbCrLf & _
         "FROM [PosProductAddons]"
        If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then _
            strQuery &= vbCrLf & "WHERE (" & String.Join(")" & vbCrLf & "AND (", astrWhere) & ")"
        ' Sort expressions are joined with commas as given, for example {"[PosProductAddonOrder]
        ' DESC", "[ProductCode]"}.
        If astrSort IsNot Nothing AndAlso astrSort.Length > 0 Then _
            strQuery &= vbCrLf & "ORDER BY " & String.Join(", ", astrSort)
        Dim scmCommand As New SqlClient.SqlCommand(strQuery, scConnection, stTransaction)
        scmCommand.CommandTimeout = SQLTIMEOUT
        If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then _
            scmCommand.Parameters.AddRange(aspParams)
        Return scmCommand
    End Function

    ''' <summary>
    ''' Creates the parameters without values so SetParamsInsert can fill them by index.
    ''' </summary>
    Protected Shared Function CreateInsert(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        Dim strQuery As String = _
          "INSERT INTO [PosProductAddons] (" & _
         "[PosProductAddonID], " & _
         "[PosProductAddonName], " & _
         "[ProductCode], " & _
         "[PosProductAddonOrder], " & _
         "[ProductCodeAddon]" & _
         ")" & vbCrLf & _
         "VALUES (" & _
         "@PosProductAddonID, " & _
         "@PosProductAddonName, " & _
         "@ProductCode, " & _
         "@PosProductAddonOrder, " & _
         "@ProductCodeAddon" & _
         ")"
        Dim scmCommand As New SqlClient.SqlCommand(strQuery, scConnection, stTransaction) With { _
            .CommandTimeout = SQLTIMEOUT _
        }
        ' The name parameter is NVarChar, while the product code columns are VarChar, matching the
        ' temp table types.
        scmCommand.Parameters.Add("@PosProductAddonID", SqlDbType.UniqueIdentifier)
        scmCommand.Parameters.Add("@PosProductAddonName", SqlDbType.NVarChar)
        scmCommand.Parameters.Add("@ProductCode", SqlDbType.VarChar)
        scmCommand.Parameters.Add("@PosProductAddonOrder", SqlDbType.Int)
        scmCommand.Parameters.Add("@ProductCodeAddon", SqlDbType.VarChar)
        Return scmCommand
    End Function

    ''' <summary>
    ''' Every non-key column is overwritten from the object. The row is chosen by its ID.
    ''' </summary>
    Protected Shared Function CreateUpdate(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        Dim strQuery As String = _
         "UPDATE [PosProductAddons]" & vbCrLf & _
         "SET [PosProductAddonName] = @PosProductAddonName, " & _
         "[ProductCode] = @ProductCode, " & _
         "[PosProductAddonOrder] = @PosProductAddonOrder, " & _
         "[ProductCodeAddon] = @ProductCodeAddon" & vbCrLf & _
         "WHERE ([PosProductAddonID] = @PosProductAddonID)"
        Dim scmCommand As New SqlClient.SqlCommand(strQuery, scConnection, stTransaction) With { _
            .CommandTimeout = SQLTIMEOUT _
        }
        scmCommand.Parameters.Add("@PosProductAddonID", SqlDbType.UniqueIdentifier)
        scmCommand.Parameters.Add("@PosProductAddonName", SqlDbType.NVarChar)
        scmCommand.Parameters.Add("@ProductCode", SqlDbType.VarChar)
        scmCommand.Parameters.Add("@PosProductAddonOrder", SqlDbType.Int)
        scmCommand.Parameters.Add("@ProductCodeAddon", SqlDbType.VarChar)
        Return scmCommand
    End Function

    ''' <summary>
    ''' SetParamsDelete fills parameter 0, the only parameter here.
    ''' </summary>
    Protected Shared Function CreateDelete(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        Dim strQuery As String = _
         "DELETE FROM [PosProductAddons]" & vbCrLf & _
         "WHERE [PosProductAddonID] = @PosProductAddonID"
        Dim scmCommand As New SqlClient.SqlCommand(strQuery, scConnection, stTransaction) With { _
            .CommandTimeout = SQLTIMEOUT _
        }
        scmCommand.Parameters.Add("@PosProductAddonID", SqlDbType.UniqueIdentifier)
        Return scmCommand
    End Function

    ''' <summary>
    ''' Builds a batch that declares a table variable, runs the MERGE with OUTPUT into that
    ''' variable, then selects from it. ProcessMerge can then read one row per action. The flags
    ''' decide which WHEN branches are included.
    ''' </summary>
    Protected Shared Function CreateBulkMerge(ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal astrPartitionFields As String(), ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        ' Rows match when their IDs are equal or when both IDs are NULL.
        Dim strQuery As String = _
         "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbCrLf & _
         "MERGE INTO [PosProductAddons] AS d" & vbCrLf & _
         "USING [#Source] AS s" & vbCrLf & _
         "ON (((d.[PosProductAddonID] IS NOT NULL AND s.[PosProductAddonID] IS NOT NULL AND d.[PosProductAddonID] = s.[PosProductAddonID]) OR (d.[PosProductAddonID] IS NULL AND s.[PosProductAddonID] IS NULL)))" & vbCrLf
        ' Each partition field adds an equality between target and source columns, with names
        ' escaped by EscapeSqlName.
        If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then _
            strQuery &= "AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField) "d." & EscapeSqlName(strField) & " = s." & EscapeSqlName(strField)).ToArray()) & ")" & vbCrLf
        ' Source rows with no matching target ID are inserted with all five columns.
        If blnInsert Then
            strQuery &= _
             "WHEN NOT MATCHED BY TARGET" & vbCrLf & _
             "    THEN INSERT ([PosProductAddonID], [PosProductAddonName], [ProductCode], [PosProductAddonOrder], [ProductCodeAddon])" & vbCrLf & _
             "    VALUES (s.[PosProductAddonID], s.[PosProductAddonName], s.[ProductCode], s.[PosProductAddonOrder], s.[ProductCodeAddon])" & vbCrLf
        End If

        ' With partition fields, deletion is limited to target rows whose partition columns equal
        ' parameters named @ followed by the field name. Without partition fields, every unmatched
        ' target row is deleted.
        If blnDelete Then
            If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
                strQuery &= "WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField) "d." & EscapeSqlName(strField) & " = @" & strField).ToArray()) & ")" & vbCrLf
            Else
                strQuery &= _
                    "WHEN NOT MATCHED BY SOURCE" & vbCrLf
            End If
            strQuery &= "    THEN DELETE" & vbCrLf
        End If

        ' [__MODIFIED__] exists only in the source, so the unqualified name is unambiguous. Only
        ' rows uploaded with the flag set to 1 are updated.
        If blnUpdate Then _
            strQuery &= "WHEN MATCHED AND " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & vbCrLf & _
                "    THEN UPDATE SET d.[PosProductAddonName] = s.[PosProductAddonName], d.[ProductCode] = s.[ProductCode], d.[PosProductAddonOrder] = s.[PosProductAddonOrder], d.[ProductCodeAddon] = s.[ProductCodeAddon]" & vbCrLf

        ' OUTPUT records the action and the source row index. Deleted rows have no source row, so
        ' their index is NULL.
        strQuery &= _
         "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbCrLf & _
         "SELECT * FROM @Output"
        Return New SqlClient.SqlCommand(strQuery, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }
    End Function

    ''' <summary>
    ''' Uses the same ID-or-both-NULL match as the MERGE. It returns a command with no parameters.
    ''' </summary>
    Protected Shared Function CreateBulkDelete(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        Dim strQuery As String = _
         "DELETE d" & vbCrLf & _
         "FROM [PosProductAddons] d" & vbCrLf & _
         "INNER JOIN [#Source] s ON (((d.[PosProductAddonID] IS NOT NULL AND s.[PosProductAddonID] IS NOT NULL AND d.[PosProductAddonID] = s.[PosProductAddonID]) OR (d.[PosProductAddonID] IS NULL AND s.[PosProductAddonID] IS NULL)))"
        Return New SqlClient.SqlCommand(strQuery, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }
    End Function

    ''' <summary>
    ''' Wraps the name in brackets and doubles any closing bracket. For example, a]b becomes [a]]b].
    ''' </summary>
    Protected Shared Function EscapeSqlName(ByVal strName As String) As String
        Return "[" & strName.Replace("]", "]]") & "]"
    End Function

    ' Ordinals
    Public NotInheritable Class Ordinals
        ' Fields
        Public FieldPosProductAddonID As Integer
        Public FieldPosProductAddonName As Integer
        Public FieldProductCode As Integer
        Public FieldPosProductAddonOrder As Integer
        Public FieldProductCodeAddon As Integer

        ' Constructors
        Public Sub New(ByVal drReader As SqlClient.SqlDataReader, Optional ByVal strFieldPrefix As String = Nothing)
            ' Column names are lowered so the lookup below ignores case.
            Dim astrFields As New List(Of String)
            For i As Integer = 0 To drReader.FieldCount - 1 Step 1
                astrFields.Add(drReader.GetName(i).ToLower())
            Next
            ' IndexOf returns -1 for a missing column, which the reader constructor treats as
            ' absent. With a prefix such as "p_", it looks for "p_posproductaddonid". If names
            ' repeat, the first occurrence wins.
            Me.FieldPosProductAddonID = astrFields.IndexOf((strFieldPrefix & "PosProductAddonID").ToLower())
            Me.FieldPosProductAddonName = astrFields.IndexOf((strFieldPrefix & "PosProductAddonName").ToLower())
            Me.FieldProductCode = astrFields.IndexOf((strFieldPrefix & "ProductCode").ToLower())
            Me.FieldPosProductAddonOrder = astrFields.IndexOf((strFieldPrefix & "PosProductAddonOrder").ToLower())
            Me.FieldProductCodeAddon = astrFields.IndexOf((strFieldPrefix & "ProductCodeAddon").ToLower())
        End Sub
    End Class

    ''' <summary>
    ''' Total is fixed at construction as Inserted plus Updated plus Deleted. For example, New
    ''' Changes(2, 1, 3) has a Total of 6.
    ''' </summary>
    Public Structure Changes
        ' Fields
        Public Total As Integer
        Public Inserted As Integer
        Public Updated As Integer
        Public Deleted As Integer

        ' Constructors
        Public Sub New(ByVal intInserted As Integer, ByVal intUpdated As Integer, ByVal intDeleted As Integer)
            Total = intInserted + intUpdated + intDeleted
            Inserted = intInserted
            Updated = intUpdated
            Deleted = intDeleted
        End Sub
    End Structure

    ' Methods
    ' (Asynchronous versions)
    Public Shared Async Function GetCountAsync(ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of Integer)
        ' The async members mirror the synchronous ones step for step, using the same command
        ' factories and awaiting the ADO.NET Async calls instead.
        Using scmCommand As SqlClient.SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return Await LoadFromScalarAsync(scmCommand)
        End Using
    End Function

    Public Shared Async Function LoadAllAsync(ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of List(Of DbPcsPosProductAddon))
        Using scmCommand As SqlClient.SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return Await LoadFromCommandListAsync(scmCommand)
        End Using
    End Function

    Public Shared Async Function LoadByIDAsync(ByVal gPosProductAddonID As Guid, ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of DbPcsPosProductAddon)
        Using scmCommand As SqlClient.SqlCommand = CreateSelect( _
         New String() { _
            "[PosProductAddonID] = @PosProductAddonID" _
         }, New SqlClient.SqlParameter() { _
            CreateParam("@PosProductAddonID", SqlDbType.UniqueIdentifier, gPosProductAddonID) _
         }, Nothing, scConnection, stTransaction)
            Return Await LoadFromCommandAsync(scmCommand)
        End Using
    End Function

    ''' <summary>
    ''' Uses the same insert-or-update choice and the same flag clearing as Save. The flags change
    ''' only after the awaited command completes.
    ''' </summary>
    Public Async Function SaveAsync(ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Task
        If Me.m_blnIsNew Then
            Using scmCommand As SqlClient.SqlCommand = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scmCommand)
                Await scmCommand.ExecuteNonQueryAsync()
                Me.m_blnIsNew = False
                Me.m_blnIsDirty = False
            End Using
        ElseIf Me.m_blnIsDirty Then
            Using scmCommand As SqlClient.SqlCommand = CreateUpdate(scConnection, stTransaction)
                SetParamsUpdate(scmCommand)
                Await scmCommand.ExecuteNonQueryAsync()
                Me.m_blnIsNew = False
                Me.m_blnIsDirty = False
            End Using
        End If
    End Function

    Public Async Function DeleteAsync(ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Task
        If Not m_blnIsNew Then
            Using scmCommand As SqlClient.SqlCommand = CreateDelete(scConnection, stTransaction)
                SetParamsDelete(scmCommand)
                Await scmCommand.ExecuteNonQueryAsync()
            End Using
        End If
    End Function

    ''' <summary>
    ''' Selects new or dirty records exactly as the synchronous bulk Save does, before handing off
    ''' to BulkMergeAsync.
    ''' </summary>
    Public Shared Async Function SaveAsync(ByVal lstRecords As List(Of DbPcsPosProductAddon), ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of Changes)
        Dim llRecords As New LinkedList(Of DbPcsPosProductAddon)
        For Each oRecord As DbPcsPosProductAddon In lstRecords
            If oRecord.m_blnIsNew OrElse _
             oRecord.m_blnIsDirty Then
                llRecords.AddLast(oRecord)
            End If
        Next
        Return Await BulkMergeAsync(llRecords.ToArray(), True, True, False, scConnection, stTransaction)
    End Function

    Public Shared Async Function SyncAsync(ByVal lstRecords As List(Of DbPcsPosProductAddon), ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of Changes)
        Return Await BulkMergeAsync(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
    End Function

    Public Shared Async Function DeleteAsync(ByVal lstRecords As List(Of DbPcsPosProductAddon), ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of Integer)
        Return Await BulkDeleteAsync(lstRecords.ToArray(), scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Uses the same create, upload, merge, drop order as BulkMerge. The Finally calls the
    ''' synchronous DropSourceTempTable because Visual Basic does not allow Await inside Finally.
    ''' </summary>
    Protected Shared Async Function BulkMergeAsync(ByVal atRecords As DbPcsPosProductAddon(), ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As Task(Of Changes)
        Dim oChanges As Changes
        Dim oException As Exception = Nothing
        Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)
        Try
            Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)

            Using scmMerge As SqlClient.SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                oChanges = Await ProcessMergeAsync(atRecords, scmMerge, scConnection, stTransaction)
            End Using
        Catch ex As Exception
            oException = ex
        Finally
            If oException Is Nothing OrElse _
             stTransaction Is Nothing Then _
                DropSourceTempTable(scConnection, stTransaction)
        End Try
        If oException IsNot Nothing Then _
            Throw oException
        For Each oRecord As DbPcsPosProductAddon In atRecords
            oRecord.m_blnIsNew = False
            oRecord.m_blnIsDirty = False
        Next
        Return oChanges
    End Function

    ''' <summary>
    ''' Mirrors BulkDelete. The upload and the DELETE are awaited, and the drop in Finally runs
    ''' synchronously.
    ''' </summary>
    Protected Shared Async Function BulkDeleteAsync(ByVal atRecords As DbPcsPosProductAddon(), ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As Task(Of Integer)
        Dim oException As Exception = Nothing
        Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)
        Try
            Using oTable As DataTable = CreateBulkDeleteTable()
                Dim oRow As DataRow
                For Each dbRecord As DbPcsPosProductAddon In atRecords
                    oRow = oTable.NewRow()
                    dbRecord.SetRowDelete(oRow)
                    oTable.Rows.Add(oRow)
                Next
                Using oBulkCopy As New SqlClient.SqlBulkCopy(scConnection, SqlClient.SqlBulkCopyOptions.Default, stTransaction)
                    oBulkCopy.DestinationTableName = "#Source"
                    For Each oColumn As DataColumn In oTable.Columns
                        oBulkCopy.ColumnMappings.Add(New SqlClient.SqlBulkCopyColumnMapping(oColumn.ColumnName, oColumn.ColumnName))
                    Next
                    Await oBulkCopy.WriteToServerAsync(oTable)
                End Using
            End Using
            Using scmDelete As SqlClient.SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                Return Await scmDelete.ExecuteNonQueryAsync()
            End Using
        Catch ex As Exception
            oException = ex
        Finally
            If oException Is Nothing OrElse _
             stTransaction Is Nothing Then _
                DropSourceTempTable(scConnection, stTransaction)
        End Try
        If oException IsNot Nothing Then _
            Throw oException
    End Function

    Protected Shared Async Function ProcessMergeAsync(ByVal atRecords As DbPcsPosProductAddon(), ByVal scMerge As SqlClient.SqlCommand, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As Task(Of Changes)
        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer
        ' Counts actions the same way ProcessMerge does, reading each output row with ReadAsync.
        Using drResults As SqlClient.SqlDataReader = Await scMerge.ExecuteReaderAsync()
            Try
                While Await drResults.ReadAsync()
                    Select Case CStr(drResults(0)).ToLowerInvariant()
                        Case "insert"
                            intInserted += 1
                        Case "update"
                            intUpdated += 1
                        Case "delete"
                            intDeleted += 1
                    End Select
                End While
            Finally
                drResults.Close()
            End Try
        End Using
        Return New Changes(intInserted, intUpdated, intDeleted)
    End Function

    ''' <summary>
    ''' Fills the DataTable the same way as UploadMergeRecordsToTemp and awaits WriteToServerAsync.
    ''' The [#Source] table must already exist on this connection.
    ''' </summary>
    Protected Shared Async Function UploadMergeRecordsToTempAsync(ByVal atRecords As DbPcsPosProductAddon(), ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As Task
        Using oTable As DataTable = CreateBulkMergeTable()
            Dim oRow As DataRow
            For Each oRecord As DbPcsPosProductAddon In atRecords
                oRow = oTable.NewRow()
                oRecord.SetRowMerge(oRow)
                oTable.Rows.Add(oRow)
            Next
            Using oBulkCopy As New SqlClient.SqlBulkCopy(scConnection, SqlClient.SqlBulkCopyOptions.Default, stTransaction)
                oBulkCopy.DestinationTableName = "#Source"
                For Each oColumn As DataColumn In oTable.Columns
                    oBulkCopy.ColumnMappings.Add(New SqlClient.SqlBulkCopyColumnMapping(oColumn.ColumnName, oColumn.ColumnName))
                Next
                Await oBulkCopy.WriteToServerAsync(oTable)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Creates the same [#Source] layout as the synchronous version. The two must be kept identical
    ''' for the upload to map by name.
    ''' </summary>
    Protected Shared Async Function CreateMergeSourceTempTableAsync(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As Task
        Dim strQuery As String = _
         "CREATE TABLE [#Source] (" & _
         "[PosProductAddonID] UNIQUEIDENTIFIER, " & _
         "[PosProductAddonName] NVARCHAR(MAX), " & _
         "[ProductCode] VARCHAR(MAX), " & _
         "[PosProductAddonOrder] INT, " & _
         "[ProductCodeAddon] VARCHAR(MAX), " & _
         "[__RecordIndex__] BIGINT IDENTITY(0, 1), " & _
         "[__MODIFIED__] BIT NOT NULL" & _
         ")"
        Using scmCommand As New SqlClient.SqlCommand(strQuery, scConnection, stTransaction)
            scmCommand.CommandTimeout = SQLTIMEOUT
            Await scmCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    Protected Shared Async Function CreateDeleteSourceTempTableAsync(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As Task
        Dim strQuery As String = _
         "CREATE TABLE [#Source] (" & _
         "[PosProductAddonID] UNIQUEIDENTIFIER" & _
         ")"
        Using scmCommand As New SqlClient.SqlCommand(strQuery, scConnection, stTransaction)
            scmCommand.CommandTimeout = SQLTIMEOUT
            Await scmCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    Protected Shared Async Function DropSourceTempTableAsync(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As Task
        Dim strQuery As String = _
         "DROP TABLE [#Source]"
        Using scmCommand As New SqlClient.SqlCommand(strQuery, scConnection, stTransaction)
            scmCommand.CommandTimeout = SQLTIMEOUT
            Await scmCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Awaits ExecuteScalarAsync and returns its Object result. GetCountAsync converts that result
    ''' to Integer.
    ''' </summary>
    Protected Shared Async Function LoadFromScalarAsync(ByVal scCommand As SqlClient.SqlCommand) As Task(Of Object)
        Return Await scCommand.ExecuteScalarAsync()
    End Function

    ''' <summary>
    ''' Returns the first row as an instance, or Nothing if there are none. The reader is closed in
    ''' the Finally on both paths.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandAsync(ByVal scCommand As SqlClient.SqlCommand) As Task(Of DbPcsPosProductAddon)
        Using drReader As SqlClient.SqlDataReader = Await scCommand.ExecuteReaderAsync()
            Try
                If Await drReader.ReadAsync() Then
                    Return New DbPcsPosProductAddon(drReader)
                End If
            Finally
                drReader.Close()
            End Try
        End Using
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds one instance per row with the positional constructor. An empty result gives an empty
    ''' list.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandListAsync(ByVal scCommand As SqlClient.SqlCommand) As Task(Of List(Of DbPcsPosProductAddon))
        Dim lstRecords As New List(Of DbPcsPosProductAddon)
        Using drReader As SqlClient.SqlDataReader = Await scCommand.ExecuteReaderAsync()
            Try
                While Await drReader.ReadAsync()
                    lstRecords.Add(New DbPcsPosProductAddon(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using
        Return lstRecords
    End Function
End Class
