' Maps rows of the PosAdvert SQL Server table to in-memory objects and writes them back. Single
' records go through parameterised INSERT, UPDATE and DELETE commands, and lists go in bulk
' through a session temp table named #Source. Property setters record edits in a dirty flag, and a
' new-record flag set by the public constructor decides whether Save inserts or updates. Bulk
' calls create #Source, fill it with SqlBulkCopy, run a MERGE or a joined DELETE against PosAdvert
' and then drop #Source, so every step must use the same open connection and, when one is given,
' the same transaction. Each synchronous member has an Async counterpart that follows the same
' steps with awaited ADO.NET calls.
Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Data.SqlClient

''' <summary>
''' Each instance holds one PosAdvert row keyed by AdvertGuid. Shared members build the SQL and load
''' or save lists of instances, while instance members save or delete a single row.
''' </summary>
Public Class DbPcsPosAdvert
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' CommandTimeout is in seconds, so 30 is 30 seconds.
    ''' IncrementDisplayCount does not set it and keeps the SqlClient default of 30 seconds.
    ''' </summary>
    Public Const SQLTIMEOUT = 30

    ''' <summary>
    ''' Name of the extra BIT column that carries each record's dirty flag into #Source; the MERGE
    ''' updates a matched row only when this column is 1.
    ''' </summary>
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD = "__MODIFIED__"

    ''' <summary>
    ''' Bracketed column names in the same order as the SELECT built by CreateSelect, which is also
    ''' the fixed ordinal order read by the protected reader constructor.
    ''' </summary>
    Public Shared ReadOnly EscapedSelectFields As String() = {"[AdvertGuid]", "[AdvertLength]", "[AdvertFrequency]", "[AdvertDisplayCount]", "[AdvertFileName]", "[AdvertEnabled]"}

    ''' <summary>
    ''' Backing fields mirror the six PosAdvert columns. The constructors and the SetParams and
    ''' SetRow methods read and write them directly, so no change events or dirty marking happen
    ''' there.
    ''' </summary>
    Private m_gAdvertGuid As Guid
    Private m_dAdvertLength As Date
    Private m_dblAdvertFrequency As Double
    Private m_intAdvertDisplayCount As Integer
    Private m_strAdvertFileName As String
    Private m_blnAdvertEnabled As Boolean

    ''' <summary>
    ''' True for instances made with the public parameterless constructor until a save succeeds.
    ''' Reader-built instances start False, so Save updates them rather than inserting them, and
    ''' Delete acts on them.
    ''' </summary>
    Private m_blnIsNew As Boolean
    ''' <summary>
    ''' Set by the setters of the five data columns when a value changes, and cleared after a
    ''' successful single or bulk save. Save skips the UPDATE when it is False, and the bulk MERGE
    ''' uses it to decide which matched rows to update.
    ''' </summary>
    Private m_blnIsDirty As Boolean

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Public Property AdvertGuid As Guid
        Set(value As Guid)
            ' Object.Equals boxes both values and compares them, so assigning an equal value
            ' raises no PropertyChanged event.
            If Not Object.Equals(m_gAdvertGuid, value) Then
                m_gAdvertGuid = value
                RaisePropertyChanged("AdvertGuid")
            End If
        End Set
        Get
            Return m_gAdvertGuid
        End Get
    End Property

    Public Property AdvertLength As Date
        Set(value As Date)
            ' Only a real change marks the record dirty and raises PropertyChanged; assigning the
            ' same value again leaves a clean loaded record to be skipped by Save.
            If Not Object.Equals(m_dAdvertLength, value) Then
                m_dAdvertLength = value
                m_blnIsDirty = True
                RaisePropertyChanged("AdvertLength")
            End If
        End Set
        Get
            Return m_dAdvertLength
        End Get
    End Property

    Public Property AdvertFrequency As Double
        Set(value As Double)
            If Not Object.Equals(m_dblAdvertFrequency, value) Then
                m_dblAdvertFrequency = value
                m_blnIsDirty = True
                RaisePropertyChanged("AdvertFrequency")
            End If
        End Set
        Get
            Return m_dblAdvertFrequency
        End Get
    End Property

    Public Property AdvertDisplayCount As Integer
        Set(value As Integer)
            If Not Object.Equals(m_intAdvertDisplayCount, value) Then
                m_intAdvertDisplayCount = value
                m_blnIsDirty = True
                RaisePropertyChanged("AdvertDisplayCount")
            End If
        End Set
        Get
            Return m_intAdvertDisplayCount
        End Get
    End Property

    Public Property AdvertFileName As String
        Set(value As String)
            ' For strings Object.Equals compares content and treats Nothing as equal to Nothing,
            ' so repeating either assignment has no effect.
            If Not Object.Equals(m_strAdvertFileName, value) Then
                m_strAdvertFileName = value
                m_blnIsDirty = True
                RaisePropertyChanged("AdvertFileName")
            End If
        End Set
        Get
            Return m_strAdvertFileName
        End Get
    End Property

    Public Property AdvertEnabled As Boolean
        Set(value As Boolean)
            If Not Object.Equals(m_blnAdvertEnabled, value) Then
                m_blnAdvertEnabled = value
                m_blnIsDirty = True
                RaisePropertyChanged("AdvertEnabled")
            End If
        End Set
        Get
            Return m_blnAdvertEnabled
        End Get
    End Property

    ''' <summary>
    ''' Creates a record that is not yet in the table. A fresh random Guid becomes its key, and the
    ''' new flag makes the first Save issue an INSERT.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        m_gAdvertGuid = Guid.NewGuid
        m_blnIsNew = True
    End Sub

    ''' <summary>
    ''' Reads columns by fixed position 0 to 5, so the reader must come from a command whose column
    ''' list matches CreateSelect's order. The flags keep their False defaults, which marks the
    ''' record as existing and clean.
    ''' </summary>
    Protected Sub New(drReader As SqlDataReader)
        m_gAdvertGuid = If(drReader(0), Nothing)
        m_dAdvertLength = drReader(1)
        m_dblAdvertFrequency = drReader(2)
        m_intAdvertDisplayCount = drReader(3)
        m_strAdvertFileName = drReader(4)
        m_blnAdvertEnabled = drReader(5)
    End Sub

    ''' <summary>
    ''' Reads only the columns the Ordinals object located and leaves any field whose ordinal is -1
    ''' at its type's default. For example, ordinals with FieldAdvertFileName = -1 leave
    ''' AdvertFileName as Nothing.
    ''' </summary>
    Public Sub New(drReader As SqlDataReader, oOrdinals As Ordinals)
        If oOrdinals.FieldAdvertGuid > -1 Then
            m_gAdvertGuid = If(drReader(oOrdinals.FieldAdvertGuid), Nothing)
        End If
        If oOrdinals.FieldAdvertLength > -1 Then
            m_dAdvertLength = drReader(oOrdinals.FieldAdvertLength)
        End If
        If oOrdinals.FieldAdvertFrequency > -1 Then
            m_dblAdvertFrequency = drReader(oOrdinals.FieldAdvertFrequency)
        End If
        If oOrdinals.FieldAdvertDisplayCount > -1 Then
            m_intAdvertDisplayCount = drReader(oOrdinals.FieldAdvertDisplayCount)
        End If
        If oOrdinals.FieldAdvertFileName > -1 Then
            m_strAdvertFileName = drReader(oOrdinals.FieldAdvertFileName)
        End If
        If oOrdinals.FieldAdvertEnabled > -1 Then
            m_blnAdvertEnabled = drReader(oOrdinals.FieldAdvertEnabled)
        End If
    End Sub

    ''' <summary>
    ''' Setters call this after updating the field, so handlers that read the property see the new
    ''' value.
    ''' </summary>
    Protected Sub RaisePropertyChanged(strPropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))
    End Sub

    ''' <summary>
    ''' Fills parameters by position, so this order must match the Parameters.Add order in
    ''' CreateInsert: guid, length, frequency, display count, file name, enabled.
    ''' </summary>
    Protected Sub SetParamsInsert(scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_gAdvertGuid
        scCommand.Parameters(1).Value = m_dAdvertLength
        scCommand.Parameters(2).Value = m_dblAdvertFrequency
        scCommand.Parameters(3).Value = m_intAdvertDisplayCount
        scCommand.Parameters(4).Value = m_strAdvertFileName
        scCommand.Parameters(5).Value = m_blnAdvertEnabled
    End Sub

    Protected Sub SetParamsUpdate(scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_gAdvertGuid
        scCommand.Parameters(1).Value = m_dAdvertLength
        scCommand.Parameters(2).Value = m_dblAdvertFrequency
        scCommand.Parameters(3).Value = m_intAdvertDisplayCount
        scCommand.Parameters(4).Value = m_strAdvertFileName
        scCommand.Parameters(5).Value = m_blnAdvertEnabled
    End Sub

    Protected Sub SetParamsDelete(scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_gAdvertGuid
    End Sub

    ''' <summary>
    ''' Writes into a row created by CreateBulkMergeTable, whose seventh column is the modified
    ''' flag. Index 6 therefore carries the dirty state that the MERGE checks before updating.
    ''' </summary>
    Protected Sub SetRowMerge(drRow As DataRow)
        drRow(0) = m_gAdvertGuid
        drRow(1) = m_dAdvertLength
        drRow(2) = m_dblAdvertFrequency
        drRow(3) = m_intAdvertDisplayCount
        drRow(4) = m_strAdvertFileName
        drRow(5) = m_blnAdvertEnabled
        drRow(6) = m_blnIsDirty
    End Sub

    ''' <summary>
    ''' Fills the single AdvertGuid column of a row from CreateBulkDeleteTable.
    ''' </summary>
    Protected Sub SetRowDelete(drRow As DataRow)
        drRow(0) = m_gAdvertGuid
    End Sub

    ''' <summary>
    ''' Counts the whole table with no filter. LoadFromScalar returns Object, and the Return
    ''' converts it implicitly to Integer.
    ''' </summary>
    Public Shared Function GetCount(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Integer
        Using scCount = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromScalar(scCount)
        End Using
    End Function

    ''' <summary>
    ''' Uses no filter and no ORDER BY, so rows come back in whatever order the server returns them.
    ''' </summary>
    Public Shared Function LoadAll(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsPosAdvert)
        Using scSelect = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scSelect)
        End Using
    End Function

    ''' <summary>
    ''' Returns Nothing when no row has the key. The guid travels as a typed UniqueIdentifier
    ''' parameter rather than as SQL text.
    ''' </summary>
    Public Shared Function LoadByID(gAdvertGuid As Guid, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As DbPcsPosAdvert
        Using scSelect = CreateSelect(New String() {"[AdvertGuid] = @AdvertGuid"}, New SqlParameter() {CreateParam("@AdvertGuid", SqlDbType.UniqueIdentifier, gAdvertGuid)}, Nothing, scConnection, stTransaction)
            Return LoadFromCommand(scSelect)
        End Using
    End Function

    ''' <summary>
    ''' Inserts new records, updates changed ones and sends nothing for clean ones. The flags are
    ''' cleared only after ExecuteNonQuery returns, so if it throws the record keeps its state and a
    ''' retry repeats the same statement.
    ''' </summary>
    Public Sub Save(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing)
        If m_blnIsNew Then
            Using scInsert = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scInsert)
                scInsert.ExecuteNonQuery()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        ElseIf m_blnIsDirty Then
            Using scUpdate = CreateUpdate(scConnection, stTransaction)
                SetParamsUpdate(scUpdate)
                scUpdate.ExecuteNonQuery()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        End If
    End Sub

    ''' <summary>
    ''' A record that was never saved has no row to remove, so nothing is sent; the flags are left
    ''' unchanged.
    ''' </summary>
    Public Sub Delete(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing)
        If Not m_blnIsNew Then
            Using scDelete = CreateDelete(scConnection, stTransaction)
                SetParamsDelete(scDelete)
                scDelete.ExecuteNonQuery()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Sends only new or dirty records to the MERGE with inserts and updates on and deletes off, so
    ''' rows absent from the list stay in the table. An empty or all-clean list still creates and
    ''' drops #Source and returns zero changes.
    ''' </summary>
    Public Shared Function Save(lstRecords As List(Of DbPcsPosAdvert), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Changes
        Dim lstChanged As New LinkedList(Of DbPcsPosAdvert)
        For Each drRecord In lstRecords
            If drRecord.m_blnIsNew OrElse drRecord.m_blnIsDirty Then
                lstChanged.AddLast(drRecord)
            End If
        Next
        Return BulkMerge(lstChanged.ToArray, True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Passes every record and enables deletion, making the table match the list. Example:
    ''' PosAdvert holds A, B and C, and the list has dirty A plus new D. The MERGE updates A,
    ''' inserts D and deletes B and C, giving Inserted 1, Updated 1, Deleted 2, Total 4. Clean
    ''' matched records cause no action.
    ''' </summary>
    Public Shared Function Sync(lstRecords As List(Of DbPcsPosAdvert), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Changes
        Return BulkMerge(lstRecords.ToArray, True, True, True, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Deletes every listed key in one statement and returns the number of rows actually removed;
    ''' the records' flags stay as they were.
    ''' </summary>
    Public Shared Function Delete(lstRecords As List(Of DbPcsPosAdvert), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Integer
        Return BulkDelete(lstRecords.ToArray, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Order matters: #Source must exist before the upload, and the MERGE reads it. Creation sits
    ''' outside the Try, so if it fails there is no table to drop.
    ''' </summary>
    Protected Shared Function BulkMerge(atRecords As DbPcsPosAdvert(), blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As Changes
        Dim cChanges As Changes
        ' The exception is held so the Finally block can decide on cleanup before it is rethrown.
        Dim exError As Exception = Nothing
        CreateMergeSourceTempTable(scConnection, stTransaction)
        Try
            UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)
            Using scMerge = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                cChanges = ProcessMerge(atRecords, scMerge, scConnection, stTransaction)
            End Using
        Catch ex As Exception
            exError = ex
        Finally
            ' Drops #Source on success, or whenever no caller transaction is involved. When an
            ' error occurred inside a caller's transaction, the drop is skipped and #Source
            ' remains on the connection.
            If exError Is Nothing OrElse stTransaction Is Nothing Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try
        If exError IsNot Nothing Then
            Throw exError
        End If
        ' Reached only after success. Every record passed in, including clean ones sent by Sync,
        ' is marked existing and clean.
        For Each tRecord In atRecords
            tRecord.m_blnIsNew = False
            tRecord.m_blnIsDirty = False
        Next
        Return cChanges
    End Function

    ''' <summary>
    ''' Follows the same create, upload, execute and drop sequence as BulkMerge, but #Source holds
    ''' only keys and the final statement is a joined DELETE.
    ''' </summary>
    Protected Shared Function BulkDelete(atRecords As DbPcsPosAdvert(), scConnection As SqlConnection, stTransaction As SqlTransaction) As Integer
        Dim intDeleted As Integer
        Dim drRow As DataRow
        Dim exError As Exception = Nothing
        CreateDeleteSourceTempTable(scConnection, stTransaction)
        Try
            Using dtDelete = CreateBulkDeleteTable()
                For Each tRecord In atRecords
                    drRow = dtDelete.NewRow
                    tRecord.SetRowDelete(drRow)
                    dtDelete.Rows.Add(drRow)
                Next
                ' The bulk copy must use the same connection and transaction as the CREATE TABLE,
                ' because #Source is a local temp table visible only to that session.
                Using sbcCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    sbcCopy.DestinationTableName = "#Source"
                    For Each dcColumn As DataColumn In dtDelete.Columns
                        ' Maps each DataTable column to the #Source column of the same name.
                        sbcCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                    Next
                    sbcCopy.WriteToServer(dtDelete)
                End Using
            End Using
            Using scDelete = CreateBulkDelete(scConnection, stTransaction)
                ' ExecuteNonQuery returns the number of PosAdvert rows removed. Duplicate keys in
                ' the list join to the same row, which is deleted only once.
                intDeleted = scDelete.ExecuteNonQuery
            End Using
        Catch ex As Exception
            exError = ex
        Finally
            If exError Is Nothing OrElse stTransaction Is Nothing Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try
        If exError IsNot Nothing Then
            Throw exError
        End If
        Return intDeleted
    End Function

    Protected Shared Function ProcessMerge(atRecords As DbPcsPosAdvert(), scMerge As SqlCommand, scConnection As SqlConnection, stTransaction As SqlTransaction) As Changes
        Dim intInserted, intUpdated, intDeleted As Integer
        Using drReader = scMerge.ExecuteReader
            Try
                While drReader.Read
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
                ' Closing the reader explicitly releases the connection for the next command once
                ' the rows are consumed, even if reading throws.
                drReader.Close()
            End Try
        End Using
        Return New Changes(intInserted, intUpdated, intDeleted)
    End Function

    ''' <summary>
    ''' Converts every record to a row through SetRowMerge and streams all rows into #Source in one
    ''' bulk copy. The server fills __RecordIndex__ itself because the DataTable has no such column.
    ''' </summary>
    Protected Shared Sub UploadMergeRecordsToTemp(atRecords As DbPcsPosAdvert(), scConnection As SqlConnection, stTransaction As SqlTransaction)
        Dim drRow As DataRow
        Using dtMerge = CreateBulkMergeTable()
            For Each tRecord In atRecords
                drRow = dtMerge.NewRow
                tRecord.SetRowMerge(drRow)
                dtMerge.Rows.Add(drRow)
            Next
            Using sbcCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                sbcCopy.DestinationTableName = "#Source"
                ' Mapping by name is required. The DataTable has seven columns while #Source has
                ' eight, with __RecordIndex__ before __MODIFIED__, so positional mapping would
                ' push the flag into the identity column.
                For Each dcColumn As DataColumn In dtMerge.Columns
                    sbcCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                Next
                sbcCopy.WriteToServer(dtMerge)
            End Using
        End Using
    End Sub

    Protected Shared Sub CreateMergeSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
        ' Column types mirror the PosAdvert parameter types. __RecordIndex__ is an identity
        ' numbered from 0, and __MODIFIED__ must be supplied for every row.
        Dim strSql = "CREATE TABLE [#Source] ([AdvertGuid] UNIQUEIDENTIFIER, [AdvertLength] DATETIME, [AdvertFrequency] FLOAT, [AdvertDisplayCount] INT, [AdvertFileName] VARCHAR(MAX), [AdvertEnabled] BIT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
        Using scCreate As New SqlCommand(strSql, scConnection, stTransaction)
            scCreate.CommandTimeout = SQLTIMEOUT
            scCreate.ExecuteNonQuery()
        End Using
    End Sub

    Protected Shared Sub CreateDeleteSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
        ' Key-only layout for BulkDelete. It shares the #Source name with the merge table, so the
        ' two cannot exist on one connection at the same time.
        Dim strSql = "CREATE TABLE [#Source] ([AdvertGuid] UNIQUEIDENTIFIER)"
        Using scCreate As New SqlCommand(strSql, scConnection, stTransaction)
            scCreate.CommandTimeout = SQLTIMEOUT
            scCreate.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Used by both bulk paths; the DROP fails if #Source does not exist on this connection.
    ''' </summary>
    Protected Shared Sub DropSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
        Dim strSql = "DROP TABLE [#Source]"
        Using scDrop As New SqlCommand(strSql, scConnection, stTransaction)
            scDrop.CommandTimeout = SQLTIMEOUT
            scDrop.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Column names must equal the #Source column names because the bulk copy maps by name; the
    ''' DataTable's own name is only a label.
    ''' </summary>
    Protected Shared Function CreateBulkMergeTable() As DataTable
        Dim dtTable As New DataTable("PosAdvert")
        dtTable.Columns.Add("AdvertGuid", GetType(Guid))
        dtTable.Columns.Add("AdvertLength", GetType(Date))
        dtTable.Columns.Add("AdvertFrequency", GetType(Double))
        dtTable.Columns.Add("AdvertDisplayCount", GetType(Integer))
        dtTable.Columns.Add("AdvertFileName", GetType(String))
        dtTable.Columns.Add("AdvertEnabled", GetType(Boolean))
        dtTable.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        Return dtTable
    End Function

    Protected Shared Function CreateBulkDeleteTable() As DataTable
        Dim dtTable As New DataTable("PosAdvert")
        dtTable.Columns.Add("AdvertGuid", GetType(Guid))
        Return dtTable
    End Function

    ''' <summary>
    ''' Returns the first column of the first row, or Nothing when the result set is empty.
    ''' </summary>
    Protected Shared Function LoadFromScalar(scCommand As SqlCommand) As Object
        Return scCommand.ExecuteScalar
    End Function

    ''' <summary>
    ''' Reads at most the first row and returns Nothing when there is none.
    ''' </summary>
    Protected Shared Function LoadFromCommand(scCommand As SqlCommand) As DbPcsPosAdvert
        Dim tRecord As DbPcsPosAdvert = Nothing
        Using drReader = scCommand.ExecuteReader
            Try
                If drReader.Read Then
                    tRecord = New DbPcsPosAdvert(drReader)
                End If
            Finally
                drReader.Close()
            End Try
        End Using
        Return tRecord
    End Function

    ''' <summary>
    ''' Returns an empty list, not Nothing, when no rows match.
    ''' </summary>
    Protected Shared Function LoadFromCommandList(scCommand As SqlCommand) As List(Of DbPcsPosAdvert)
        Dim lstRecords As New List(Of DbPcsPosAdvert)
        Using drReader = scCommand.ExecuteReader
            Try
                While drReader.Read
                    lstRecords.Add(New DbPcsPosAdvert(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using
        Return lstRecords
    End Function

    ''' <summary>
    ''' Sets Value at creation so that CreateSelect and CreateCount can take ready-made parameters.
    ''' </summary>
    Protected Shared Function CreateParam(strName As String, sdtType As SqlDbType, objValue As Object) As SqlParameter
        Return New SqlParameter(strName, sdtType) With {.Value = objValue}
    End Function

    Protected Shared Function CreateCount(astrWhere As String(), aspParams As SqlParameter(), scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSql = "SELECT COUNT(*)" & vbCrLf & "FROM [PosAdvert]"
        If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then
            strSql &= vbCrLf & "WHERE (" & String.Join(")" & vbCrLf & "AND (", astrWhere) & ")"
        End If
        Dim scCommand As New SqlCommand(strSql, scConnection, stTransaction)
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
    ''' A negative limit means no TOP, and 0 or more adds one; for example, 5 gives SELECT TOP (5).
    ''' Sort fragments are joined with commas. The column order is fixed because the reader
    ''' constructor reads by position.
    ''' </summary>
    Protected Shared Function CreateSelect(astrWhere As String(), aspParams As SqlParameter(), astrSort As String(), intLimit As Integer, scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSql As String
        If intLimit < 0 Then
            strSql = "SELECT "
        Else
            strSql = "SELECT TOP (" & CStr(intLimit) & ") "
        End If
        strSql &= "[AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled]" & vbCrLf & "FROM [PosAdvert]"
        If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then
            strSql &= vbCrLf & "WHERE (" & String.Join(")" & vbCrLf & "AND (", astrWhere) & ")"
        End If
        If astrSort IsNot Nothing AndAlso astrSort.Length > 0 Then
            strSql &= vbCrLf & "ORDER BY " & String.Join(", ", astrSort)
        End If
        Dim scCommand As New SqlCommand(strSql, scConnection, stTransaction)
        scCommand.CommandTimeout = SQLTIMEOUT
        If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then
            scCommand.Parameters.AddRange(aspParams)
        End If
        Return scCommand
    End Function

    ''' <summary>
    ''' Parameters are added without values; SetParamsInsert fills them by index before execution.
    ''' </summary>
    Protected Shared Function CreateInsert(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSql = "INSERT INTO [PosAdvert] ([AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled])" & vbCrLf & "VALUES (@AdvertGuid, @AdvertLength, @AdvertFrequency, @AdvertDisplayCount, @AdvertFileName, @AdvertEnabled)"
        Dim scCommand As New SqlCommand(strSql, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@AdvertGuid", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@AdvertLength", SqlDbType.DateTime)
        scCommand.Parameters.Add("@AdvertFrequency", SqlDbType.Float)
        scCommand.Parameters.Add("@AdvertDisplayCount", SqlDbType.Int)
        scCommand.Parameters.Add("@AdvertFileName", SqlDbType.VarChar)
        scCommand.Parameters.Add("@AdvertEnabled", SqlDbType.Bit)
        Return scCommand
    End Function

    ''' <summary>
    ''' AdvertGuid is not in the SET list, so Save cannot change a record's key.
    ''' </summary>
    Protected Shared Function CreateUpdate(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSql = "UPDATE [PosAdvert]" & vbCrLf & "SET [AdvertLength] = @AdvertLength, [AdvertFrequency] = @AdvertFrequency, [AdvertDisplayCount] = @AdvertDisplayCount, [AdvertFileName] = @AdvertFileName, [AdvertEnabled] = @AdvertEnabled" & vbCrLf & "WHERE ([AdvertGuid] = @AdvertGuid)"
        Dim scCommand As New SqlCommand(strSql, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@AdvertGuid", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@AdvertLength", SqlDbType.DateTime)
        scCommand.Parameters.Add("@AdvertFrequency", SqlDbType.Float)
        scCommand.Parameters.Add("@AdvertDisplayCount", SqlDbType.Int)
        scCommand.Parameters.Add("@AdvertFileName", SqlDbType.VarChar)
        scCommand.Parameters.Add("@AdvertEnabled", SqlDbType.Bit)
        Return scCommand
    End Function

    Protected Shared Function CreateDelete(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSql = "DELETE FROM [PosAdvert]" & vbCrLf & "WHERE [AdvertGuid] = @AdvertGuid"
        Dim scCommand As New SqlCommand(strSql, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@AdvertGuid", SqlDbType.UniqueIdentifier)
        Return scCommand
    End Function

    ''' <summary>
    ''' Builds a MERGE from #Source into PosAdvert keyed on AdvertGuid, where two NULL keys also
    ''' count as a match. The three flags switch the INSERT, DELETE and UPDATE branches
    ''' independently. OUTPUT writes each action and its source row index into a table variable, and
    ''' the final SELECT returns it to ProcessMerge.
    ''' </summary>
    Protected Shared Function CreateBulkMerge(blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, astrPartitionFields As String(), scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSql = "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbCrLf &
            "MERGE INTO [PosAdvert] AS d" & vbCrLf &
            "USING [#Source] AS s" & vbCrLf &
            "ON (((d.[AdvertGuid] IS NOT NULL AND s.[AdvertGuid] IS NOT NULL AND d.[AdvertGuid] = s.[AdvertGuid]) OR (d.[AdvertGuid] IS NULL AND s.[AdvertGuid] IS NULL)))" & vbCrLf
        ' Partition fields add equality conditions on more columns to the match. The bulk callers
        ' here pass Nothing, so only the key decides.
        If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
            strSql = strSql & "AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField) "d." & EscapeSqlName(strField) & " = s." & EscapeSqlName(strField)).ToArray) & ")" & vbCrLf
        End If
        If blnInsert Then
            strSql &= "WHEN NOT MATCHED BY TARGET" & vbCrLf
            strSql &= "    THEN INSERT ([AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled])" & vbCrLf
            strSql &= "    VALUES (s.[AdvertGuid], s.[AdvertLength], s.[AdvertFrequency], s.[AdvertDisplayCount], s.[AdvertFileName], s.[AdvertEnabled])" & vbCrLf
        End If
        ' Without partitions, NOT MATCHED BY SOURCE deletes every PosAdvert row whose key is
        ' absent from #Source, which is how Sync removes rows missing from its list.
        If blnDelete Then
            If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
                strSql = strSql & "WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField) "d." & EscapeSqlName(strField) & " = @" & strField).ToArray) & ")" & vbCrLf
            Else
                strSql &= "WHEN NOT MATCHED BY SOURCE" & vbCrLf
            End If
            strSql &= "    THEN DELETE" & vbCrLf
        End If
        If blnUpdate Then
            ' Matched rows whose __MODIFIED__ is 0 are left untouched and produce no OUTPUT row,
            ' so clean records are not counted as updates.
            strSql = strSql & "WHEN MATCHED AND " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & vbCrLf
            strSql &= "    THEN UPDATE SET d.[AdvertLength] = s.[AdvertLength], d.[AdvertFrequency] = s.[AdvertFrequency], d.[AdvertDisplayCount] = s.[AdvertDisplayCount], d.[AdvertFileName] = s.[AdvertFileName], d.[AdvertEnabled] = s.[AdvertEnabled]" & vbCrLf
        End If
        ' For deletions s.[__RecordIndex__] is NULL because no source row exists; ProcessMerge
        ' reads only the action column.
        strSql &= "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbCrLf
        strSql &= "SELECT * FROM @Output"
        Return New SqlCommand(strSql, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
    End Function

    Protected Shared Function CreateBulkDelete(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        ' Uses the same NULL-aware key match as the MERGE; rows with no counterpart in #Source are
        ' kept.
        Dim strSql = "DELETE d" & vbCrLf & "FROM [PosAdvert] d" & vbCrLf & "INNER JOIN [#Source] s ON (((d.[AdvertGuid] IS NOT NULL AND s.[AdvertGuid] IS NOT NULL AND d.[AdvertGuid] = s.[AdvertGuid]) OR (d.[AdvertGuid] IS NULL AND s.[AdvertGuid] IS NULL)))"
        Return New SqlCommand(strSql, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
    End Function

    ''' <summary>
    ''' Wraps a name in brackets and doubles any closing bracket inside it, so a]b becomes [a]]b].
    ''' </summary>
    Protected Shared Function EscapeSqlName(strName As String) As String
        Return "[" & strName.Replace("]", "]]") & "]"
    End Function

    ''' <summary>
    ''' Filters on the enabled bit with a literal condition, so no parameters are needed.
    ''' </summary>
    Public Shared Function LoadAllActive(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsPosAdvert)
        Using scSelect = CreateSelect(New String() {"[AdvertEnabled] = 1"}, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scSelect)
        End Using
    End Function

    ''' <summary>
    ''' Increments on the server in one UPDATE, so concurrent calls each add 1 without a
    ''' read-modify-write. An unknown id affects no rows and raises no error, and no loaded instance
    ''' is changed.
    ''' </summary>
    Public Shared Sub IncrementDisplayCount(gAdvertID As Guid, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing)
        Dim strSql = "UPDATE [PosAdvert] SET [AdvertDisplayCount] = [AdvertDisplayCount] + 1 WHERE [AdvertGuid] = @AdvertGuid"
        Using scUpdate As New SqlCommand(strSql, scConnection, stTransaction)
            ' AddWithValue infers the UniqueIdentifier type from the Guid value.
            scUpdate.Parameters.AddWithValue("@AdvertGuid", gAdvertID)
            scUpdate.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Holds column positions for the public reader constructor, found by name so that callers can
    ''' read from queries with any column order.
    ''' </summary>
    Public NotInheritable Class Ordinals
        Public FieldAdvertGuid As Integer
        Public FieldAdvertLength As Integer
        Public FieldAdvertFrequency As Integer
        Public FieldAdvertDisplayCount As Integer
        Public FieldAdvertFileName As Integer
        Public FieldAdvertEnabled As Integer

        ''' <summary>
        ''' Names are compared in lower case, so matching ignores case, and a missing column gives
        ''' -1 from IndexOf. Example: reader columns Id, AdvertGuid and advertenabled give
        ''' FieldAdvertGuid 1, FieldAdvertEnabled 2 and -1 for the other four. With a prefix such as
        ''' a_, only columns named a_AdvertGuid and so on are matched.
        ''' </summary>
        Public Sub New(drReader As SqlDataReader, Optional strFieldPrefix As String = Nothing)
            Dim lstNames As New List(Of String)
            For intIndex = 0 To drReader.FieldCount - 1
                lstNames.Add(drReader.GetName(intIndex).ToLower)
            Next
            FieldAdvertGuid = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "AdvertGuid").ToLower)
            FieldAdvertLength = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "AdvertLength").ToLower)
            FieldAdvertFrequency = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "AdvertFrequency").ToLower)
            FieldAdvertDisplayCount = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "AdvertDisplayCount").ToLower)
            FieldAdvertFileName = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "AdvertFileName").ToLower)
            FieldAdvertEnabled = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "AdvertEnabled").ToLower)
        End Sub
    End Class

    ''' <summary>
    ''' Holds the counts from one MERGE. Total is their sum, so 2 inserted, 1 updated and 0 deleted
    ''' give Total 3.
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
    ''' CInt converts the boxed COUNT(*) value to Integer.
    ''' </summary>
    Public Shared Async Function GetCountAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        Using scCount = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return CInt(Await LoadFromScalarAsync(scCount))
        End Using
    End Function

    Public Shared Async Function LoadAllAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of List(Of DbPcsPosAdvert))
        Using scSelect = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return Await LoadFromCommandListAsync(scSelect)
        End Using
    End Function

    Public Shared Async Function LoadByIDAsync(gAdvertGuid As Guid, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of DbPcsPosAdvert)
        Using scSelect = CreateSelect(New String() {"[AdvertGuid] = @AdvertGuid"}, New SqlParameter() {CreateParam("@AdvertGuid", SqlDbType.UniqueIdentifier, gAdvertGuid)}, Nothing, scConnection, stTransaction)
            Return Await LoadFromCommandAsync(scSelect)
        End Using
    End Function

    ''' <summary>
    ''' Uses the same flag logic as Save; the flags change only after the awaited command completes
    ''' without an exception.
    ''' </summary>
    Public Async Function SaveAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task
        If m_blnIsNew Then
            Using scInsert = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scInsert)
                Await scInsert.ExecuteNonQueryAsync()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        ElseIf m_blnIsDirty Then
            Using scUpdate = CreateUpdate(scConnection, stTransaction)
                SetParamsUpdate(scUpdate)
                Await scUpdate.ExecuteNonQueryAsync()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        End If
    End Function

    ''' <summary>
    ''' Like Delete, sends nothing for records that were never saved.
    ''' </summary>
    Public Async Function DeleteAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task
        If Not m_blnIsNew Then
            Using scDelete = CreateDelete(scConnection, stTransaction)
                SetParamsDelete(scDelete)
                Await scDelete.ExecuteNonQueryAsync()
            End Using
        End If
    End Function

    ''' <summary>
    ''' Filters like the synchronous Save: only new or dirty records reach the MERGE, and deletes
    ''' stay off.
    ''' </summary>
    Public Shared Async Function SaveAsync(lstRecords As List(Of DbPcsPosAdvert), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
        Dim lstChanged As New LinkedList(Of DbPcsPosAdvert)
        For Each drRecord In lstRecords
            If drRecord.m_blnIsNew OrElse drRecord.m_blnIsDirty Then
                lstChanged.AddLast(drRecord)
            End If
        Next
        Return Await BulkMergeAsync(lstChanged.ToArray, True, True, False, scConnection, stTransaction)
    End Function

    Public Shared Async Function SyncAsync(lstRecords As List(Of DbPcsPosAdvert), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
        Return Await BulkMergeAsync(lstRecords.ToArray, True, True, True, scConnection, stTransaction)
    End Function

    Public Shared Async Function DeleteAsync(lstRecords As List(Of DbPcsPosAdvert), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        Return Await BulkDeleteAsync(lstRecords.ToArray, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Mirrors BulkMerge step for step, but the cleanup in Finally calls the synchronous
    ''' DropSourceTempTable.
    ''' </summary>
    Protected Shared Async Function BulkMergeAsync(atRecords As DbPcsPosAdvert(), blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As Task(Of Changes)
        Dim cChanges As Changes
        Dim exError As Exception = Nothing
        Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)
        Try
            Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)
            Using scMerge = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                cChanges = Await ProcessMergeAsync(atRecords, scMerge, scConnection, stTransaction)
            End Using
        Catch ex As Exception
            exError = ex
        Finally
            ' Follows the same rule as BulkMerge: #Source is kept only when an error occurred
            ' inside a caller's transaction.
            If exError Is Nothing OrElse stTransaction Is Nothing Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try
        If exError IsNot Nothing Then
            Throw exError
        End If
        For Each tRecord In atRecords
            tRecord.m_blnIsNew = False
            tRecord.m_blnIsDirty = False
        Next
        Return cChanges
    End Function

    ''' <summary>
    ''' Async twin of BulkDelete, with the same key-only temp table and the same cleanup rule.
    ''' </summary>
    Protected Shared Async Function BulkDeleteAsync(atRecords As DbPcsPosAdvert(), scConnection As SqlConnection, stTransaction As SqlTransaction) As Task(Of Integer)
        Dim intDeleted As Integer
        Dim drRow As DataRow
        Dim exError As Exception = Nothing
        Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)
        Try
            Using dtDelete = CreateBulkDeleteTable()
                For Each tRecord In atRecords
                    drRow = dtDelete.NewRow
                    tRecord.SetRowDelete(drRow)
                    dtDelete.Rows.Add(drRow)
                Next
                Using sbcCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    sbcCopy.DestinationTableName = "#Source"
                    For Each dcColumn As DataColumn In dtDelete.Columns
                        sbcCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                    Next
                    Await sbcCopy.WriteToServerAsync(dtDelete)
                End Using
            End Using
            Using scDelete = CreateBulkDelete(scConnection, stTransaction)
                intDeleted = Await scDelete.ExecuteNonQueryAsync
            End Using
        Catch ex As Exception
            exError = ex
        Finally
            If exError Is Nothing OrElse stTransaction Is Nothing Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try
        If exError IsNot Nothing Then
            Throw exError
        End If
        Return intDeleted
    End Function

    Protected Shared Async Function ProcessMergeAsync(atRecords As DbPcsPosAdvert(), scMerge As SqlCommand, scConnection As SqlConnection, stTransaction As SqlTransaction) As Task(Of Changes)
        Dim intInserted, intUpdated, intDeleted As Integer
        Using drReader = Await scMerge.ExecuteReaderAsync
            Try
                While Await drReader.ReadAsync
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
    ''' Async form of UploadMergeRecordsToTemp, using the same by-name column mapping.
    ''' </summary>
    Protected Shared Async Function UploadMergeRecordsToTempAsync(atRecords As DbPcsPosAdvert(), scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
        Using dtMerge = CreateBulkMergeTable()
            Dim drRow As DataRow
            For Each tRecord In atRecords
                drRow = dtMerge.NewRow
                tRecord.SetRowMerge(drRow)
                dtMerge.Rows.Add(drRow)
            Next
            Using sbcCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                sbcCopy.DestinationTableName = "#Source"
                For Each dcColumn As DataColumn In dtMerge.Columns
                    sbcCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                Next
                Await sbcCopy.WriteToServerAsync(dtMerge)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Must stay in step with CreateMergeSourceTempTable and CreateBulkMergeTable so that the
    ''' upload and the MERGE line up.
    ''' </summary>
    Protected Shared Async Function CreateMergeSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
        Dim strSql = "CREATE TABLE [#Source] ([AdvertGuid] UNIQUEIDENTIFIER, [AdvertLength] DATETIME, [AdvertFrequency] FLOAT, [AdvertDisplayCount] INT, [AdvertFileName] VARCHAR(MAX), [AdvertEnabled] BIT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
        Using scCreate As New SqlCommand(strSql, scConnection, stTransaction)
            scCreate.CommandTimeout = SQLTIMEOUT
            Await scCreate.ExecuteNonQueryAsync()
        End Using
    End Function

    Protected Shared Async Function CreateDeleteSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
        Dim strSql = "CREATE TABLE [#Source] ([AdvertGuid] UNIQUEIDENTIFIER)"
        Using scCreate As New SqlCommand(strSql, scConnection, stTransaction)
            scCreate.CommandTimeout = SQLTIMEOUT
            Await scCreate.ExecuteNonQueryAsync()
        End Using
    End Function

    Protected Shared Async Function DropSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
        Dim strSql = "DROP TABLE [#Source]"
        Using scDrop As New SqlCommand(strSql, scConnection, stTransaction)
            scDrop.CommandTimeout = SQLTIMEOUT
            Await scDrop.ExecuteNonQueryAsync()
        End Using
    End Function

    Protected Shared Async Function LoadFromScalarAsync(scCommand As SqlCommand) As Task(Of Object)
        Return Await scCommand.ExecuteScalarAsync
    End Function

    ''' <summary>
    ''' Returns Nothing when no row is read.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandAsync(scCommand As SqlCommand) As Task(Of DbPcsPosAdvert)
        Dim tRecord As DbPcsPosAdvert = Nothing
        Using drReader = Await scCommand.ExecuteReaderAsync
            Try
                If Await drReader.ReadAsync Then
                    tRecord = New DbPcsPosAdvert(drReader)
                End If
            Finally
                drReader.Close()
            End Try
        End Using
        Return tRecord
    End Function

    ''' <summary>
    ''' Returns an empty list when no rows match.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandListAsync(scCommand As SqlCommand) As Task(Of List(Of DbPcsPosAdvert))
        Dim lstRecords As New List(Of DbPcsPosAdvert)
        Using drReader = Await scCommand.ExecuteReaderAsync
            Try
                While Await drReader.ReadAsync
                    lstRecords.Add(New DbPcsPosAdvert(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using
        Return lstRecords
    End Function
End Class
