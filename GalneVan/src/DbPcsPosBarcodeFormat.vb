' Maps rows of the PosBarcodeFormats SQL Server table to objects that track whether each is new or
' edited and raise change notifications, and picks a stored format for a scanned barcode by prefix
' and length. Single records are read through generated SELECT commands and written with
' parameterised INSERT, UPDATE or DELETE statements. Lists are written in bulk: a #Source temp
' table is created, rows are copied into it with SqlBulkCopy, a MERGE or joined DELETE runs
' against it, and the table is dropped. The merge output carries each source row's position, so
' generated IDs flow back to the matching objects. Every command runs on the caller's connection,
' which must already be open, and optional transaction; the async members repeat the same steps.
Imports System.Data
Imports System.Data.SqlClient

Public Class DbPcsPosBarcodeFormat
    Implements System.ComponentModel.INotifyPropertyChanged

#Region "Constants"

    ''' <summary>
    ''' CommandTimeout is in seconds, so this allows 30 s per command.
    ''' </summary>
    Public Const SQLTIMEOUT As Integer = 30

    ''' <summary>
    ''' Column name shared by the #Source temp table, the DataTable built for bulk copy and the
    ''' MERGE update condition. Bulk copy maps columns by name, so all three spellings must stay
    ''' identical.
    ''' </summary>
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

#End Region

#Region "Declarations"

    Private m_intID As Integer
    Private m_strPrefixMatch As String
    Private m_strDataFormat As String

    ''' <summary>
    ''' True only for objects made with the public parameterless constructor, until a save or bulk
    ''' merge succeeds. It makes the single-record save insert rather than update, and it stops the
    ''' single-record delete from running.
    ''' </summary>
    Private m_blnIsNew As Boolean
    ''' <summary>
    ''' Set by the PrefixMatch and DataFormat setters and cleared after a save. It decides whether a
    ''' single-record save updates and whether a list save includes the record. The bulk merge also
    ''' copies it into the __MODIFIED__ column, which gates the UPDATE branch.
    ''' </summary>
    Private m_blnIsDirty As Boolean

    ''' <summary>
    ''' Process-wide cache filled by BarcodeFormats. It is shared by every caller and replaced as a
    ''' whole on reload.
    ''' </summary>
    Private Shared ms_lstFormats As List(Of DbPcsPosBarcodeFormat)
    ''' <summary>
    ''' Connection string that ms_lstFormats was loaded with; a change in the global string makes
    ''' the cache reload.
    ''' </summary>
    Private Shared ms_strLastConnectionString As String

    ''' <summary>
    ''' Bracketed column names in the same order as the SELECT that CreateSelect builds and the
    ''' positional reader constructor expects.
    ''' </summary>
    Public Shared ReadOnly EscapedSelectFields As String() = {"[ID]", "[PrefixMatch]", "[DataFormat]"}

#End Region

#Region "Events"

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

#End Region

#Region "Properties"

    Public Property ID As Integer
        Get
            Return m_intID
        End Get
        Set(ByVal Value As Integer)
            ' Changing ID raises PropertyChanged but leaves m_blnIsDirty unchanged, so ID alone
            ' never makes a record eligible for an update. The insert and merge paths use this
            ' setter to store IDs generated by the server.
            If Not Equals(m_intID, Value) Then
                m_intID = Value
                RaisePropertyChanged("ID")
            End If
        End Set
    End Property

    Public Property PrefixMatch As String
        Get
            Return m_strPrefixMatch
        End Get
        Set(ByVal Value As String)
            If Not Equals(m_strPrefixMatch, Value) Then
                m_strPrefixMatch = Value

                ' Marks the record for the next Save, in addition to notifying listeners.
                m_blnIsDirty = True

                RaisePropertyChanged("PrefixMatch")
            End If
        End Set
    End Property

    Public Property DataFormat As String
        Get
            Return m_strDataFormat
        End Get
        Set(ByVal Value As String)
            If Not Equals(m_strDataFormat, Value) Then
                m_strDataFormat = Value

                m_blnIsDirty = True

                RaisePropertyChanged("DataFormat")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Lazily loads every row of the table through LoadAll on a new connection built from
    ''' g_strConnectionString. The same list instance is returned until the connection string
    ''' changes. Edits made to the returned objects are not written back unless a save method is
    ''' called.
    ''' </summary>
    Public Shared ReadOnly Property BarcodeFormats As List(Of DbPcsPosBarcodeFormat)
        Get
            ' Reload conditions: nothing cached yet, or g_strConnectionString differs from the one
            ' used for the last load. A change in the string therefore forces a reload even when
            ' the old list is still populated.
            If ms_lstFormats Is Nothing OrElse g_strConnectionString <> ms_strLastConnectionString Then
                Using objConnection As New SqlConnection(g_strConnectionString)
                    objConnection.Open()

                    ms_lstFormats = LoadAll(objConnection)

                    objConnection.Close()
                End Using

                ms_strLastConnectionString = g_strConnectionString
            End If

            Return ms_lstFormats
        End Get
    End Property

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Creates a record in the new state. Its ID stays 0 until a save reads back the identity
    ''' generated by the server.
    ''' </summary>
    Public Sub New()
        m_blnIsNew = True
    End Sub

    ''' <summary>
    ''' Reads columns by position 0, 1 and 2, which matches the column order that CreateSelect
    ''' emits. The record starts neither new nor dirty, and property change events are not raised.
    ''' </summary>
    Protected Sub New(ByVal drReader As SqlDataReader)
        m_intID = drReader(0)
        m_strPrefixMatch = drReader(1)
        m_strDataFormat = drReader(2)
    End Sub

    ''' <summary>
    ''' Reads columns by the ordinals found by name in Ordinals. A field whose ordinal is -1 was
    ''' absent from the result set and keeps its default (0 or Nothing).
    ''' </summary>
    Public Sub New(ByVal drReader As SqlDataReader, ByVal oOrdinals As Ordinals)
        If oOrdinals.FieldID > -1 Then m_intID = drReader(oOrdinals.FieldID)
        If oOrdinals.FieldPrefixMatch > -1 Then m_strPrefixMatch = drReader(oOrdinals.FieldPrefixMatch)
        If oOrdinals.FieldDataFormat > -1 Then m_strDataFormat = drReader(oOrdinals.FieldDataFormat)
    End Sub

#End Region

#Region "Methods"

    Protected Sub RaisePropertyChanged(ByVal strPropertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(strPropertyName))
    End Sub

    Protected Sub SetParamsInsert(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_strPrefixMatch
        scCommand.Parameters(1).Value = m_strDataFormat
    End Sub

    Protected Sub SetParamsUpdate(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_intID
        scCommand.Parameters(1).Value = m_strPrefixMatch
        scCommand.Parameters(2).Value = m_strDataFormat
    End Sub

    Protected Sub SetParamsDelete(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_intID
    End Sub

    ''' <summary>
    ''' Fills a row of the table built by CreateBulkMergeTable. The column positions are ID,
    ''' PrefixMatch, DataFormat and then the modified flag.
    ''' </summary>
    Protected Sub SetRowMerge(ByVal drRow As DataRow)
        drRow(0) = m_intID
        drRow(1) = m_strPrefixMatch
        drRow(2) = m_strDataFormat
        ' Feeds the __MODIFIED__ column. An existing row is only updated by the MERGE when this is
        ' True, so unchanged records in a Sync cost no write.
        drRow(3) = m_blnIsDirty
    End Sub

    Protected Sub SetRowDelete(ByVal drRow As DataRow)
        drRow(0) = m_intID
    End Sub

    ''' <summary>
    ''' Counts every row of the table through an unfiltered COUNT(*).
    ''' </summary>
    Public Shared Function GetCount(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Integer
        Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return CInt(LoadFromScalar(scCommand))
        End Using
    End Function

    ''' <summary>
    ''' Returns all rows in the order the server yields them, because no ORDER BY is passed. An
    ''' empty table gives an empty list, not Nothing.
    ''' </summary>
    Public Shared Function LoadAll(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As List(Of DbPcsPosBarcodeFormat)
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Looks up one row by primary key through a parameterised WHERE clause. Returns Nothing when
    ''' no row has that ID.
    ''' </summary>
    Public Shared Function LoadByID(ByVal intID As Integer, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As DbPcsPosBarcodeFormat
        Using scCommand As SqlCommand = CreateSelect(New String() {"[ID] = @ID"}, New SqlParameter() {CreateParam("@ID", SqlDbType.Int, intID)}, Nothing, scConnection, stTransaction)
            Return LoadFromCommand(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Inserts when the record is new, updates when it is only dirty, and otherwise does nothing.
    ''' Both executed branches clear both flags afterwards, so a second call without further edits
    ''' issues no SQL.
    ''' </summary>
    Public Sub Save(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)
        If m_blnIsNew Then
            Using scInsert As SqlCommand = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scInsert)

                ' The insert batch ends with SELECT * FROM @Output, so the new identity comes back
                ' as the first column of the only row.
                Using drReader As SqlDataReader = scInsert.ExecuteReader()
                    Try
                        ' Assigning through the ID property raises PropertyChanged with the
                        ' generated key.
                        If drReader.Read() Then ID = CInt(drReader(0))
                    Finally
                        drReader.Close()
                    End Try
                End Using

                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        ElseIf m_blnIsDirty Then
            Using scUpdate As SqlCommand = CreateUpdate(scConnection, stTransaction)
                SetParamsUpdate(scUpdate)
                scUpdate.ExecuteNonQuery()

                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Deletes by ID only when the record has been loaded or saved before. A never-saved record is
    ''' skipped. The flags are left unchanged.
    ''' </summary>
    Public Sub Delete(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)
        If Not m_blnIsNew Then
            Using scDelete As SqlCommand = CreateDelete(scConnection, stTransaction)
                SetParamsDelete(scDelete)
                scDelete.ExecuteNonQuery()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Filters to records that are new or dirty, then merges them with insert and update enabled
    ''' and delete disabled. Rows already in the table but absent from the list are left alone. An
    ''' empty selection still creates and drops the temp table and returns all-zero counts.
    ''' </summary>
    Public Shared Function Save(ByVal lstRecords As List(Of DbPcsPosBarcodeFormat), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Changes
        Dim oRecord As DbPcsPosBarcodeFormat
        Dim lstChanged As New LinkedList(Of DbPcsPosBarcodeFormat)

        For Each oRecord In lstRecords
            If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then lstChanged.AddLast(oRecord)
        Next

        ' Collecting the records into a LinkedList and then an array fixes their order. That array
        ' index is what the MERGE output reports back as __RecordIndex__.
        Return BulkMerge(lstChanged.ToArray(), True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Merges every passed record with insert, update and delete enabled. Any table row whose ID is
    ''' not in the list is deleted, so an empty list removes every row. Unchanged existing records
    ''' match but are not updated, because their modified flag is False.
    ''' </summary>
    Public Shared Function Sync(ByVal lstRecords As List(Of DbPcsPosBarcodeFormat), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Changes
        Return BulkMerge(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Deletes every table row whose ID appears among the records, in one statement, and returns
    ''' the number of rows the server removed. New records carry ID 0 and only delete a row that has
    ''' ID 0.
    ''' </summary>
    Public Shared Function Delete(ByVal lstRecords As List(Of DbPcsPosBarcodeFormat), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Integer
        Return BulkDelete(lstRecords.ToArray(), scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Runs the bulk merge in a fixed order: create #Source, fill it, run MERGE, read the output,
    ''' then drop #Source. The temp table must exist before the upload and outlive the MERGE. Any
    ''' failure is captured, the cleanup decision is made, and the exception is raised again. Only a
    ''' fully successful merge clears the state flags on every record.
    ''' </summary>
    Protected Shared Function BulkMerge(ByVal atRecords As DbPcsPosBarcodeFormat(), ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Changes
        Dim udtChanges As Changes
        Dim exError As Exception = Nothing

        ' Created outside the Try block. If creation fails, no drop is attempted and the exception
        ' propagates directly.
        CreateMergeSourceTempTable(scConnection, stTransaction)

        Try
            UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)

            Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                udtChanges = ProcessMerge(atRecords, scMerge, scConnection, stTransaction)
            End Using
        Catch ex As Exception
            exError = ex
        Finally
            ' Drops #Source after success, or after a failure when there is no caller transaction.
            ' When a failure happens inside a caller's transaction, the drop is skipped and the
            ' temp table's fate is left to that transaction.
            If exError Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try

        If exError IsNot Nothing Then Throw exError

        ' Reached only on success. Every passed record, including unchanged ones from Sync, is
        ' then considered persisted.
        For Each oRecord As DbPcsPosBarcodeFormat In atRecords
            oRecord.m_blnIsNew = False
            oRecord.m_blnIsDirty = False
        Next

        Return udtChanges
    End Function

    ''' <summary>
    ''' Same create, fill, execute and drop pattern as BulkMerge, with a single-column #Source
    ''' holding the IDs to delete. The count returned comes from ExecuteNonQuery on the joined
    ''' DELETE.
    ''' </summary>
    Protected Shared Function BulkDelete(ByVal atRecords As DbPcsPosBarcodeFormat(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Integer
        Dim intCount As Integer
        Dim drRow As DataRow
        Dim exError As Exception = Nothing

        CreateDeleteSourceTempTable(scConnection, stTransaction)

        Try
            Using dtTable As DataTable = CreateBulkDeleteTable()
                For Each oRecord As DbPcsPosBarcodeFormat In atRecords
                    drRow = dtTable.NewRow()
                    oRecord.SetRowDelete(drRow)
                    dtTable.Rows.Add(drRow)
                Next

                ' Uses the caller's transaction so the copied rows are visible to the DELETE that
                ' follows on the same connection.
                Using sbcCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    sbcCopy.DestinationTableName = "#Source"

                    ' Maps each DataTable column to the temp table column with the same name, so
                    ' positions in the two tables need not agree.
                    For Each dcColumn As DataColumn In dtTable.Columns
                        sbcCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                    Next

                    sbcCopy.WriteToServer(dtTable)
                End Using
            End Using

            Using scDelete As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                intCount = scDelete.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            exError = ex
        Finally
            If exError Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try

        If exError IsNot Nothing Then Throw exError

        Return intCount
    End Function

    ''' <summary>
    ''' Reads one output row per action taken by the MERGE. Column 0 is INSERTED.ID, column 1 is
    ''' $action and column 2 is the source row's __RecordIndex__. Counts each action and writes
    ''' generated or matched IDs back into the records.
    ''' </summary>
    Protected Shared Function ProcessMerge(ByVal atRecords As DbPcsPosBarcodeFormat(), ByVal scMerge As SqlCommand, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Changes
        Dim intInserted, intUpdated, intDeleted As Integer

        Using drReader As SqlDataReader = scMerge.ExecuteReader()
            Try
                While drReader.Read()
                    ' For a deleted row, no source row exists, so the index is NULL and nothing is
                    ' written back. Otherwise the index is the array position. For example, with
                    ' records {A, B}, B is copied second, gets __RecordIndex__ 1, and its new ID
                    ' lands in atRecords(1).
                    If Not drReader.IsDBNull(2) Then atRecords(CInt(drReader(2))).ID = CInt(drReader(0))

                    ' The MERGE $action value is INSERT, UPDATE or DELETE. Lower-casing makes the
                    ' comparison independent of its case.
                    Select Case CStr(drReader(1)).ToLowerInvariant()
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

        ' Rows that the MERGE matched but did not change produce no output row, so they are not
        ' counted.
        Return New Changes(intInserted, intUpdated, intDeleted)
    End Function

    ''' <summary>
    ''' Builds a DataTable with one row per record in array order and bulk-copies it into #Source.
    ''' The table has no __RecordIndex__ column, so the server's IDENTITY(0, 1) numbers the rows
    ''' starting at 0. ProcessMerge relies on that numbering following the array order.
    ''' </summary>
    Protected Shared Sub UploadMergeRecordsToTemp(ByVal atRecords As DbPcsPosBarcodeFormat(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        Dim drRow As DataRow

        Using dtTable As DataTable = CreateBulkMergeTable()
            For Each oRecord As DbPcsPosBarcodeFormat In atRecords
                drRow = dtTable.NewRow()
                oRecord.SetRowMerge(drRow)
                dtTable.Rows.Add(drRow)
            Next

            ' Default options, so the server generates identity values rather than keeping any
            ' from the source.
            Using sbcCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                sbcCopy.DestinationTableName = "#Source"

                For Each dcColumn As DataColumn In dtTable.Columns
                    sbcCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                Next

                sbcCopy.WriteToServer(dtTable)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' The ID column is nullable and carries no identity. New records are sent with ID 0, which
    ''' normally matches no table row, so the MERGE inserts them. __RecordIndex__ is generated from
    ''' 0 upward, and __MODIFIED__ must be supplied for every row because it is NOT NULL.
    ''' </summary>
    Protected Shared Sub CreateMergeSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        Dim strSql As String = "CREATE TABLE [#Source] ([ID] INT, [PrefixMatch] VARCHAR(MAX), [DataFormat] VARCHAR(MAX), [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"

        Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Holds only the keys that BulkDelete joins against.
    ''' </summary>
    Protected Shared Sub CreateDeleteSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        Dim strSql As String = "CREATE TABLE [#Source] ([ID] INT)"

        Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Used by both bulk paths, because both name their temp table #Source. A connection can hold
    ''' only one table of that name at a time, so the bulk operations cannot overlap on the same
    ''' connection.
    ''' </summary>
    Protected Shared Sub DropSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        Dim strSql As String = "DROP TABLE [#Source]"

        Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Column names and order must match the #Source columns used by the name-based bulk copy
    ''' mapping, and the positions written by SetRowMerge.
    ''' </summary>
    Protected Shared Function CreateBulkMergeTable() As DataTable
        Dim dtTable As New DataTable("PosBarcodeFormats")

        dtTable.Columns.Add("ID", GetType(Integer))
        dtTable.Columns.Add("PrefixMatch", GetType(String))
        dtTable.Columns.Add("DataFormat", GetType(String))
        dtTable.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))

        Return dtTable
    End Function

    ''' <summary>
    ''' Matches the single ID column of the delete temp table and the position written by
    ''' SetRowDelete.
    ''' </summary>
    Protected Shared Function CreateBulkDeleteTable() As DataTable
        Dim dtTable As New DataTable("PosBarcodeFormats")

        dtTable.Columns.Add("ID", GetType(Integer))

        Return dtTable
    End Function

    ''' <summary>
    ''' Returns the first column of the first row, which for COUNT(*) is the row count.
    ''' </summary>
    Protected Shared Function LoadFromScalar(ByVal scCommand As SqlCommand) As Object
        Return scCommand.ExecuteScalar()
    End Function

    ''' <summary>
    ''' Builds a record from the first row only. It relies on the column order of CreateSelect, and
    ''' returns Nothing when the result is empty.
    ''' </summary>
    Protected Shared Function LoadFromCommand(ByVal scCommand As SqlCommand) As DbPcsPosBarcodeFormat
        Dim oRecord As DbPcsPosBarcodeFormat = Nothing

        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                If drReader.Read() Then oRecord = New DbPcsPosBarcodeFormat(drReader)
            Finally
                drReader.Close()
            End Try
        End Using

        Return oRecord
    End Function

    ''' <summary>
    ''' Builds one record per row with the positional constructor. The result is never Nothing, only
    ''' possibly empty.
    ''' </summary>
    Protected Shared Function LoadFromCommandList(ByVal scCommand As SqlCommand) As List(Of DbPcsPosBarcodeFormat)
        Dim lstRecords As New List(Of DbPcsPosBarcodeFormat)

        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                While drReader.Read()
                    lstRecords.Add(New DbPcsPosBarcodeFormat(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using

        Return lstRecords
    End Function

    ''' <summary>
    ''' Sets the type explicitly so the parameter does not take its type from the value.
    ''' </summary>
    Protected Shared Function CreateParam(ByVal strName As String, ByVal sdtType As SqlDbType, ByVal objValue As Object) As SqlParameter
        Return New SqlParameter(strName, sdtType) With {.Value = objValue}
    End Function

    ''' <summary>
    ''' Builds a COUNT(*) over the table, optionally filtered. Each WHERE fragment is wrapped in
    ''' parentheses and joined with AND. Callers here pass no filter.
    ''' </summary>
    Protected Shared Function CreateCount(ByVal astrWhere As String(), ByVal aspParams As SqlParameter(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strSql As String = "SELECT COUNT(*)" & vbCrLf & "FROM [PosBarcodeFormats]"

        ' For example, fragments {"[ID] > @A", "[ID] < @B"} become WHERE ([ID] > @A) AND ([ID] <
        ' @B), each on its own line. The fragments are inserted as raw SQL, and values must travel
        ' in aspParams.
        If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then strSql = strSql & vbCrLf & "WHERE (" & String.Join(")" & vbCrLf & "AND (", astrWhere) & ")"

        Dim scCommand As New SqlCommand(strSql, scConnection, stTransaction)
        scCommand.CommandTimeout = SQLTIMEOUT

        If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then scCommand.Parameters.AddRange(aspParams)

        Return scCommand
    End Function

    ''' <summary>
    ''' Passes -1 as the limit, which omits TOP.
    ''' </summary>
    Protected Shared Function CreateSelect(ByVal astrWhere As String(), ByVal aspParams As SqlParameter(), ByVal astrSort As String(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Builds the SELECT in a fixed column order of ID, PrefixMatch and DataFormat, which the
    ''' positional reader constructor depends on. A limit of 0 or more adds TOP. Filters are ANDed
    ''' as in CreateCount, and sort terms are joined with commas into ORDER BY.
    ''' </summary>
    Protected Shared Function CreateSelect(ByVal astrWhere As String(), ByVal aspParams As SqlParameter(), ByVal astrSort As String(), ByVal intLimit As Integer, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strSql As String

        If intLimit < 0 Then
            strSql = "SELECT "
        Else
            ' For example, intLimit 5 gives SELECT TOP (5) [ID], ....
            strSql = "SELECT TOP (" & CStr(intLimit) & ") "
        End If

        strSql &= "[ID], [PrefixMatch], [DataFormat]" & vbCrLf & "FROM [PosBarcodeFormats]"

        If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then strSql = strSql & vbCrLf & "WHERE (" & String.Join(")" & vbCrLf & "AND (", astrWhere) & ")"

        If astrSort IsNot Nothing AndAlso astrSort.Length > 0 Then strSql = strSql & vbCrLf & "ORDER BY " & String.Join(", ", astrSort)

        Dim scCommand As New SqlCommand(strSql, scConnection, stTransaction)
        scCommand.CommandTimeout = SQLTIMEOUT

        If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then scCommand.Parameters.AddRange(aspParams)

        Return scCommand
    End Function

    ''' <summary>
    ''' Returns a command whose parameters exist but have no values yet. SetParamsInsert fills them
    ''' by position.
    ''' </summary>
    Protected Shared Function CreateInsert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        ' The OUTPUT clause captures the identity assigned to the new row into a table variable.
        ' The final SELECT returns it to the reader in Save.
        Dim strSql As String = "DECLARE @Output TABLE([ID] INT);" & vbCrLf &
                               "INSERT INTO [PosBarcodeFormats] ([PrefixMatch], [DataFormat])" & vbCrLf &
                               "OUTPUT INSERTED.[ID] INTO @Output" & vbCrLf &
                               "VALUES (@PrefixMatch, @DataFormat);" & vbCrLf &
                               "SELECT * FROM @Output"

        Dim scCommand As New SqlCommand(strSql, scConnection, stTransaction)
        scCommand.CommandTimeout = SQLTIMEOUT
        scCommand.Parameters.Add("@PrefixMatch", SqlDbType.VarChar)
        scCommand.Parameters.Add("@DataFormat", SqlDbType.VarChar)

        Return scCommand
    End Function

    ''' <summary>
    ''' Updates both editable columns of the row with the given ID. SetParamsUpdate fills the three
    ''' parameters in the order they are added here.
    ''' </summary>
    Protected Shared Function CreateUpdate(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strSql As String = "UPDATE [PosBarcodeFormats]" & vbCrLf &
                               "SET [PrefixMatch] = @PrefixMatch, [DataFormat] = @DataFormat" & vbCrLf &
                               "WHERE ([ID] = @ID)"

        Dim scCommand As New SqlCommand(strSql, scConnection, stTransaction)
        scCommand.CommandTimeout = SQLTIMEOUT
        scCommand.Parameters.Add("@ID", SqlDbType.Int)
        scCommand.Parameters.Add("@PrefixMatch", SqlDbType.VarChar)
        scCommand.Parameters.Add("@DataFormat", SqlDbType.VarChar)

        Return scCommand
    End Function

    Protected Shared Function CreateDelete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strSql As String = "DELETE FROM [PosBarcodeFormats]" & vbCrLf &
                               "WHERE [ID] = @ID"

        Dim scCommand As New SqlCommand(strSql, scConnection, stTransaction)
        scCommand.CommandTimeout = SQLTIMEOUT
        scCommand.Parameters.Add("@ID", SqlDbType.Int)

        Return scCommand
    End Function

    ''' <summary>
    ''' Builds a MERGE from #Source into the table that matches rows on ID. It optionally inserts
    ''' unmatched source rows, deletes table rows missing from the source, and updates matched rows
    ''' flagged as modified. It outputs the resulting ID, the action and the source row index into a
    ''' table variable, then selects it back. Every caller in this class passes Nothing for the
    ''' partition fields.
    ''' </summary>
    Protected Shared Function CreateBulkMerge(ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal astrPartitionFields As String(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strSql As String = "DECLARE @Output TABLE([ID] INT, [__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbCrLf &
                               "MERGE INTO [PosBarcodeFormats] AS d" & vbCrLf &
                               "USING [#Source] AS s" & vbCrLf &
                               "ON (((d.[ID] IS NOT NULL AND s.[ID] IS NOT NULL AND d.[ID] = s.[ID]) OR (d.[ID] IS NULL AND s.[ID] IS NULL)))" & vbCrLf

        ' Partition fields narrow the match further, so rows must also agree on each named column.
        ' For example, {"Shop"} would add AND (d.[Shop] = s.[Shop]).
        If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
            strSql = strSql & "AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField As String) "d." & EscapeSqlName(strField) & " = s." & EscapeSqlName(strField)).ToArray()) & ")" & vbCrLf
        End If

        ' New rows get their ID from the table; the ID in the source row is not inserted.
        If blnInsert Then
            strSql &= "WHEN NOT MATCHED BY TARGET" & vbCrLf
            strSql &= "    THEN INSERT ([PrefixMatch], [DataFormat])" & vbCrLf
            strSql &= "    VALUES (s.[PrefixMatch], s.[DataFormat])" & vbCrLf
        End If

        ' Deletion runs only when the merge is a full sync. Without partition fields it removes
        ' every table row absent from #Source.
        If blnDelete Then
            If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
                ' With partition fields, deletion is limited to target rows whose fields equal
                ' parameters named @ plus the field name. Those parameters are not added by this
                ' method.
                strSql = strSql & "WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField As String) "d." & EscapeSqlName(strField) & " = @" & strField).ToArray()) & ")" & vbCrLf
            Else
                strSql &= "WHEN NOT MATCHED BY SOURCE" & vbCrLf
            End If

            strSql &= "    THEN DELETE" & vbCrLf
        End If

        ' Matched rows are rewritten only when the source modified flag is 1. Other matches
        ' produce no action and no output row.
        If blnUpdate Then
            strSql = strSql & "WHEN MATCHED AND " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & vbCrLf
            strSql &= "    THEN UPDATE SET d.[PrefixMatch] = s.[PrefixMatch], d.[DataFormat] = s.[DataFormat]" & vbCrLf
        End If

        ' For DELETE, INSERTED.[ID] and s.[__RecordIndex__] are NULL. ProcessMerge relies on that
        ' NULL index to skip the ID write-back.
        strSql &= "OUTPUT INSERTED.[ID], $action, s.[__RecordIndex__] INTO @Output;" & vbCrLf
        strSql &= "SELECT * FROM @Output"

        Return New SqlCommand(strSql, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
    End Function

    ''' <summary>
    ''' Deletes every table row whose ID appears in #Source in one statement. The row count it
    ''' affects is what BulkDelete returns.
    ''' </summary>
    Protected Shared Function CreateBulkDelete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strSql As String = "DELETE d" & vbCrLf &
                               "FROM [PosBarcodeFormats] d" & vbCrLf &
                               "INNER JOIN [#Source] s ON (((d.[ID] IS NOT NULL AND s.[ID] IS NOT NULL AND d.[ID] = s.[ID]) OR (d.[ID] IS NULL AND s.[ID] IS NULL)))"

        Return New SqlCommand(strSql, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
    End Function

    ''' <summary>
    ''' Brackets an identifier and doubles any closing bracket. For example, a]b becomes [a]]b].
    ''' </summary>
    Protected Shared Function EscapeSqlName(ByVal strName As String) As String
        Return "[" & strName.Replace("]", "]]") & "]"
    End Function

    ''' <summary>
    ''' Scans the cached BarcodeFormats in list order and returns the first format whose prefix
    ''' begins the barcode and whose DataFormat length equals the barcode length. For example,
    ''' prefix 02 with a 13-character DataFormat matches a 13-character barcode beginning with 02.
    ''' Returns Nothing when no format fits.
    ''' </summary>
    Public Shared Function GetBarcodeFormat(strBarcode As String) As DbPcsPosBarcodeFormat
        For Each oBarcodeFormat As DbPcsPosBarcodeFormat In BarcodeFormats
            If strBarcode.StartsWith(oBarcodeFormat.PrefixMatch) AndAlso strBarcode.Length = oBarcodeFormat.DataFormat.Length Then Return oBarcodeFormat
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Same test as GetBarcodeFormat, but lazily yields every fitting format in cache order instead
    ''' of only the first.
    ''' </summary>
    Public Shared Iterator Function MatchingFormats(strBarcode As String) As IEnumerable(Of DbPcsPosBarcodeFormat)
        For Each oBarcodeFormat As DbPcsPosBarcodeFormat In BarcodeFormats
            If strBarcode.StartsWith(oBarcodeFormat.PrefixMatch) AndAlso strBarcode.Length = oBarcodeFormat.DataFormat.Length Then Yield oBarcodeFormat
        Next
    End Function

    ''' <summary>
    ''' Resolves the position of each column by name once per result set, so the ordinal-based
    ''' constructor can read rows whose columns come in any order.
    ''' </summary>
    Public NotInheritable Class Ordinals
        Public FieldID As Integer
        Public FieldPrefixMatch As Integer
        Public FieldDataFormat As Integer

        ''' <summary>
        ''' Names are compared in lower case, so matching ignores case. The optional prefix supports
        ''' result sets with prefixed column names: prefix bf_ looks for bf_id, bf_prefixmatch and
        ''' bf_dataformat.
        ''' </summary>
        Public Sub New(ByVal drReader As SqlDataReader, Optional ByVal strFieldPrefix As String = Nothing)
            Dim lstNames As New List(Of String)

            For intIndex As Integer = 0 To drReader.FieldCount - 1
                lstNames.Add(drReader.GetName(intIndex).ToLower())
            Next

            ' IndexOf yields -1 for a missing column, which tells the constructor to skip that
            ' field.
            FieldID = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "ID").ToLower())
            FieldPrefixMatch = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "PrefixMatch").ToLower())
            FieldDataFormat = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "DataFormat").ToLower())
        End Sub
    End Class

    ''' <summary>
    ''' Action counts reported by a bulk merge.
    ''' </summary>
    Public Structure Changes
        Public Total As Integer
        Public Inserted As Integer
        Public Updated As Integer
        Public Deleted As Integer

        Public Sub New(intInserted As Integer, intUpdated As Integer, intDeleted As Integer)
            ' Total is the sum of the three counts. For example, 2 inserted, 1 updated and 0
            ' deleted give a Total of 3.
            Total = intInserted + intUpdated + intDeleted
            Inserted = intInserted
            Updated = intUpdated
            Deleted = intDeleted
        End Sub
    End Structure

#End Region

#Region "Async Methods"

    ''' <summary>
    ''' Async counterpart of GetCount, using the same generated COUNT(*) command.
    ''' </summary>
    Public Shared Async Function GetCountAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return CInt(Await LoadFromScalarAsync(scCommand))
        End Using
    End Function

    Public Shared Async Function LoadAllAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of List(Of DbPcsPosBarcodeFormat))
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return Await LoadFromCommandListAsync(scCommand)
        End Using
    End Function

    Public Shared Async Function LoadByIDAsync(ByVal intID As Integer, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of DbPcsPosBarcodeFormat)
        Using scCommand As SqlCommand = CreateSelect(New String() {"[ID] = @ID"}, New SqlParameter() {CreateParam("@ID", SqlDbType.Int, intID)}, Nothing, scConnection, stTransaction)
            Return Await LoadFromCommandAsync(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Async counterpart of the instance Save, with the same insert, update or no-op choice and the
    ''' same flag handling.
    ''' </summary>
    Public Async Function SaveAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task
        If m_blnIsNew Then
            Using scInsert As SqlCommand = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scInsert)

                Using drReader As SqlDataReader = Await scInsert.ExecuteReaderAsync()
                    Try
                        If Await drReader.ReadAsync() Then ID = CInt(drReader(0))
                    Finally
                        drReader.Close()
                    End Try
                End Using

                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        ElseIf m_blnIsDirty Then
            Using scUpdate As SqlCommand = CreateUpdate(scConnection, stTransaction)
                SetParamsUpdate(scUpdate)
                Await scUpdate.ExecuteNonQueryAsync()

                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        End If
    End Function

    ''' <summary>
    ''' Async counterpart of the instance Delete. It is also skipped for records that are still new.
    ''' </summary>
    Public Async Function DeleteAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task
        If Not m_blnIsNew Then
            Using scDelete As SqlCommand = CreateDelete(scConnection, stTransaction)
                SetParamsDelete(scDelete)
                Await scDelete.ExecuteNonQueryAsync()
            End Using
        End If
    End Function

    ''' <summary>
    ''' Async counterpart of the list Save. It merges only new or dirty records, without deletion.
    ''' </summary>
    Public Shared Async Function SaveAsync(ByVal lstRecords As List(Of DbPcsPosBarcodeFormat), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
        Dim oRecord As DbPcsPosBarcodeFormat
        Dim lstChanged As New LinkedList(Of DbPcsPosBarcodeFormat)

        For Each oRecord In lstRecords
            If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then lstChanged.AddLast(oRecord)
        Next

        Return Await BulkMergeAsync(lstChanged.ToArray(), True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Async counterpart of Sync. An empty list here also deletes every table row.
    ''' </summary>
    Public Shared Async Function SyncAsync(ByVal lstRecords As List(Of DbPcsPosBarcodeFormat), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
        Return Await BulkMergeAsync(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
    End Function

    Public Shared Async Function DeleteAsync(ByVal lstRecords As List(Of DbPcsPosBarcodeFormat), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        Return Await BulkDeleteAsync(lstRecords.ToArray(), scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Same step order and error handling as BulkMerge. The temp table drop in the Finally block
    ''' runs synchronously.
    ''' </summary>
    Protected Shared Async Function BulkMergeAsync(ByVal atRecords As DbPcsPosBarcodeFormat(), ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Changes)
        Dim udtChanges As Changes
        Dim exError As Exception = Nothing

        Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)

        Try
            Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)

            Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                udtChanges = Await ProcessMergeAsync(atRecords, scMerge, scConnection, stTransaction)
            End Using
        Catch ex As Exception
            exError = ex
        Finally
            If exError Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try

        If exError IsNot Nothing Then Throw exError

        For Each oRecord As DbPcsPosBarcodeFormat In atRecords
            oRecord.m_blnIsNew = False
            oRecord.m_blnIsDirty = False
        Next

        Return udtChanges
    End Function

    ''' <summary>
    ''' Same sequence as BulkDelete, awaiting the temp table creation, the copy and the DELETE.
    ''' </summary>
    Protected Shared Async Function BulkDeleteAsync(ByVal atRecords As DbPcsPosBarcodeFormat(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Integer)
        Dim intCount As Integer
        Dim drRow As DataRow
        Dim exError As Exception = Nothing

        Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)

        Try
            Using dtTable As DataTable = CreateBulkDeleteTable()
                For Each oRecord As DbPcsPosBarcodeFormat In atRecords
                    drRow = dtTable.NewRow()
                    oRecord.SetRowDelete(drRow)
                    dtTable.Rows.Add(drRow)
                Next

                Using sbcCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    sbcCopy.DestinationTableName = "#Source"

                    For Each dcColumn As DataColumn In dtTable.Columns
                        sbcCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                    Next

                    Await sbcCopy.WriteToServerAsync(dtTable)
                End Using
            End Using

            Using scDelete As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                intCount = Await scDelete.ExecuteNonQueryAsync()
            End Using
        Catch ex As Exception
            exError = ex
        Finally
            If exError Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try

        If exError IsNot Nothing Then Throw exError

        Return intCount
    End Function

    ''' <summary>
    ''' Same output handling as ProcessMerge. NULL record indexes mark deleted rows and are skipped.
    ''' </summary>
    Protected Shared Async Function ProcessMergeAsync(ByVal atRecords As DbPcsPosBarcodeFormat(), ByVal scMerge As SqlCommand, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Changes)
        Dim intInserted, intUpdated, intDeleted As Integer

        Using drReader As SqlDataReader = Await scMerge.ExecuteReaderAsync()
            Try
                While Await drReader.ReadAsync()
                    If Not drReader.IsDBNull(2) Then atRecords(CInt(drReader(2))).ID = CInt(drReader(0))

                    Select Case CStr(drReader(1)).ToLowerInvariant()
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
    ''' Same row order and name-based mapping as UploadMergeRecordsToTemp, so __RecordIndex__ still
    ''' follows the array position.
    ''' </summary>
    Protected Shared Async Function UploadMergeRecordsToTempAsync(ByVal atRecords As DbPcsPosBarcodeFormat(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        Using dtTable As DataTable = CreateBulkMergeTable()
            Dim drRow As DataRow

            For Each oRecord As DbPcsPosBarcodeFormat In atRecords
                drRow = dtTable.NewRow()
                oRecord.SetRowMerge(drRow)
                dtTable.Rows.Add(drRow)
            Next

            Using sbcCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                sbcCopy.DestinationTableName = "#Source"

                For Each dcColumn As DataColumn In dtTable.Columns
                    sbcCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                Next

                Await sbcCopy.WriteToServerAsync(dtTable)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Must create the same column layout as CreateMergeSourceTempTable, because the shared upload
    ''' and MERGE code depend on it.
    ''' </summary>
    Protected Shared Async Function CreateMergeSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        Dim strSql As String = "CREATE TABLE [#Source] ([ID] INT, [PrefixMatch] VARCHAR(MAX), [DataFormat] VARCHAR(MAX), [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"

        Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    Protected Shared Async Function CreateDeleteSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        Dim strSql As String = "CREATE TABLE [#Source] ([ID] INT)"

        Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Async form of DropSourceTempTable.
    ''' </summary>
    Protected Shared Async Function DropSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        Dim strSql As String = "DROP TABLE [#Source]"

        Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    Protected Shared Async Function LoadFromScalarAsync(ByVal scCommand As SqlCommand) As Task(Of Object)
        Return Await scCommand.ExecuteScalarAsync()
    End Function

    ''' <summary>
    ''' Reads only the first row, and returns Nothing when the result is empty.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandAsync(ByVal scCommand As SqlCommand) As Task(Of DbPcsPosBarcodeFormat)
        Dim oRecord As DbPcsPosBarcodeFormat = Nothing

        Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync()
            Try
                If Await drReader.ReadAsync() Then oRecord = New DbPcsPosBarcodeFormat(drReader)
            Finally
                drReader.Close()
            End Try
        End Using

        Return oRecord
    End Function

    ''' <summary>
    ''' Builds one record per row by column position, and returns an empty list for an empty result.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandListAsync(ByVal scCommand As SqlCommand) As Task(Of List(Of DbPcsPosBarcodeFormat))
        Dim lstRecords As New List(Of DbPcsPosBarcodeFormat)

        Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync()
            Try
                While Await drReader.ReadAsync()
                    lstRecords.Add(New DbPcsPosBarcodeFormat(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using

        Return lstRecords
    End Function

#End Region

End Class
