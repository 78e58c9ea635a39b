' Maps rows of the PosSafeDrop table to change-tracked objects and moves them between memory and
' SQL Server, with each operation in a synchronous and an Async form. Single records go through
' parameterized INSERT, UPDATE and DELETE commands chosen by the m_blnIsNew and m_blnIsDirty
' flags. Lists go through a shared bulk path: create a #Source temp table, upload rows with
' SqlBulkCopy, run a MERGE or joined DELETE against it, then drop it. Every command in one
' operation must share the same open connection and transaction, because #Source exists only in
' that connection's session.
Imports System.ComponentModel
Imports System.Data.SqlClient

Public Class DbPcsPosSafeDrop
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Raised by every property setter when its value actually changes, so bound UI can refresh.
    ''' </summary>
    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' CommandTimeout is in seconds, so 30 allows 30 seconds per command.
    ''' GetShiftSafeDropTotal does not set it and keeps the provider default.
    ''' </summary>
    Public Const SQLTIMEOUT As Integer = 30
    ''' <summary>
    ''' Must stay identical to the flag column name in the #Source CREATE TABLE and in
    ''' CreateBulkMergeTable, because SqlBulkCopy maps columns by name and the MERGE tests this
    ''' column before updating.
    ''' </summary>
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

    ''' <summary>
    ''' Per-action row counts from a bulk merge; Total is computed once in the constructor, e.g. 2
    ''' inserted, 3 updated and 1 deleted give Total 6, and it does not follow later edits to the
    ''' other fields.
    ''' </summary>
    Public Structure Changes
        Public Sub New(intInserted As Integer, intUpdated As Integer, intDeleted As Integer)
            Total = intInserted + intUpdated + intDeleted
            Inserted = intInserted
            Updated = intUpdated
            Deleted = intDeleted
        End Sub

        Public Total As Integer
        Public Inserted As Integer
        Public Updated As Integer
        Public Deleted As Integer
    End Structure

    ''' <summary>
    ''' A fresh record gets a new GUID and is marked new, so Save issues an INSERT; the date stays
    ''' at DateTime.MinValue, which lies below the lower bound of SQL DATETIME (1753), so callers
    ''' must set SafeDropDate before saving.
    ''' </summary>
    Public Sub New()
        m_gSafeDropGuid = System.Guid.NewGuid()
        m_blnIsNew = True
    End Sub

    ''' <summary>
    ''' Reads by fixed position, so the reader's columns must come in the order CreateSelect lists
    ''' them. The record is left neither new nor dirty, so Save does nothing until a setter changes
    ''' a value.
    ''' </summary>
    Protected Sub New(ByVal drReader As SqlDataReader)
        m_gSafeDropGuid = drReader(0)
        m_dSafeDropDate = drReader(1)
        m_lngSafeDropShiftID = drReader(2)
        m_strSafeDropUser = drReader(3)
        m_strSafeDropTerminal = drReader(4)
        m_decSafeDropAmount = drReader(5)
    End Sub

    ''' <summary>
    ''' Reads by looked-up position; a field whose ordinal is -1 keeps its type's default
    ''' (Guid.Empty, DateTime.MinValue, 0 or Nothing). The record counts as existing, so a later
    ''' Save updates the row whose GUID equals whatever was loaded.
    ''' </summary>
    Public Sub New(drReader As SqlDataReader, oOrdinals As Ordinals)
        If oOrdinals.FieldSafeDropGuid > -1 Then m_gSafeDropGuid = drReader(oOrdinals.FieldSafeDropGuid)
        If oOrdinals.FieldSafeDropDate > -1 Then m_dSafeDropDate = drReader(oOrdinals.FieldSafeDropDate)
        If oOrdinals.FieldSafeDropShiftID > -1 Then m_lngSafeDropShiftID = drReader(oOrdinals.FieldSafeDropShiftID)
        If oOrdinals.FieldSafeDropUser > -1 Then m_strSafeDropUser = drReader(oOrdinals.FieldSafeDropUser)
        If oOrdinals.FieldSafeDropTerminal > -1 Then m_strSafeDropTerminal = drReader(oOrdinals.FieldSafeDropTerminal)
        If oOrdinals.FieldSafeDropAmount > -1 Then m_decSafeDropAmount = drReader(oOrdinals.FieldSafeDropAmount)
    End Sub

    Private m_gSafeDropGuid As System.Guid
    Private m_dSafeDropDate As System.DateTime
    Private m_lngSafeDropShiftID As Long
    Private m_strSafeDropUser As String
    Private m_strSafeDropTerminal As String
    Private m_decSafeDropAmount As Decimal

    ''' <summary>
    ''' True only for records made with the parameterless constructor, until a Save or bulk merge
    ''' succeeds; Delete skips records still marked new.
    ''' </summary>
    Private m_blnIsNew As Boolean
    ''' <summary>
    ''' Set by the setters of every property except SafeDropGuid; it decides whether Save sends an
    ''' UPDATE and is uploaded as the merge modified flag.
    ''' </summary>
    Private m_blnIsDirty As Boolean

    Protected Sub RaisePropertyChanged(strPropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))
    End Sub

    ''' <summary>
    ''' Parameter indexes 0 to 5 rely on CreateInsert adding the parameters in this same order.
    ''' </summary>
    Protected Sub SetParamsInsert(scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_gSafeDropGuid
        scCommand.Parameters(1).Value = m_dSafeDropDate
        scCommand.Parameters(2).Value = m_lngSafeDropShiftID
        scCommand.Parameters(3).Value = m_strSafeDropUser
        scCommand.Parameters(4).Value = m_strSafeDropTerminal
        scCommand.Parameters(5).Value = m_decSafeDropAmount
    End Sub
    ''' <summary>
    ''' Fills by index, including the GUID at 0 that feeds the WHERE clause; CreateUpdate adds its
    ''' parameters in the insert order so these indexes line up.
    ''' </summary>
    Protected Sub SetParamsUpdate(scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_gSafeDropGuid
        scCommand.Parameters(1).Value = m_dSafeDropDate
        scCommand.Parameters(2).Value = m_lngSafeDropShiftID
        scCommand.Parameters(3).Value = m_strSafeDropUser
        scCommand.Parameters(4).Value = m_strSafeDropTerminal
        scCommand.Parameters(5).Value = m_decSafeDropAmount
    End Sub
    Protected Sub SetParamsDelete(scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_gSafeDropGuid
    End Sub

    ''' <summary>
    ''' Column positions follow CreateBulkMergeTable: the six data fields first, then the dirty flag
    ''' at index 6, which becomes the __MODIFIED__ column.
    ''' </summary>
    Protected Sub SetRowMerge(drRow As DataRow)
        drRow(0) = m_gSafeDropGuid
        drRow(1) = m_dSafeDropDate
        drRow(2) = m_lngSafeDropShiftID
        drRow(3) = m_strSafeDropUser
        drRow(4) = m_strSafeDropTerminal
        drRow(5) = m_decSafeDropAmount
        ' A new record that was never edited uploads 0 here; it is still inserted, because the
        ' insert branch of the MERGE does not test the flag.
        drRow(6) = m_blnIsDirty
    End Sub

    Protected Sub SetRowDelete(drRow As DataRow)
        drRow(0) = m_gSafeDropGuid
    End Sub

    Public Property SafeDropGuid As System.Guid
        Get
            Return m_gSafeDropGuid
        End Get
        Set
            ' Equals compares the boxed values, so assigning an equal GUID raises nothing. Unlike
            ' the other setters this one does not mark the record dirty, so a GUID change alone
            ' leaves Save on a loaded record doing nothing.
            If Not Equals(m_gSafeDropGuid, Value) Then
                m_gSafeDropGuid = Value
                RaisePropertyChanged("SafeDropGuid")
            End If
        End Set
    End Property
    Public Property SafeDropDate As System.DateTime
        Get
            Return m_dSafeDropDate
        End Get
        Set
            ' A value equal to the current one leaves the dirty flag and event untouched, so
            ' re-assigning loaded values keeps a record clean.
            If Not Equals(m_dSafeDropDate, Value) Then
                m_dSafeDropDate = Value
                m_blnIsDirty = True
                RaisePropertyChanged("SafeDropDate")
            End If
        End Set
    End Property
    Public Property SafeDropShiftID As Long
        Get
            Return m_lngSafeDropShiftID
        End Get
        Set
            If Not Equals(m_lngSafeDropShiftID, Value) Then
                m_lngSafeDropShiftID = Value
                m_blnIsDirty = True
                RaisePropertyChanged("SafeDropShiftID")
            End If
        End Set
    End Property
    Public Property SafeDropUser As String
        Get
            Return m_strSafeDropUser
        End Get
        Set
            If Not Equals(m_strSafeDropUser, Value) Then
                m_strSafeDropUser = Value
                m_blnIsDirty = True
                RaisePropertyChanged("SafeDropUser")
            End If
        End Set
    End Property
    Public Property SafeDropTerminal As String
        Get
            Return m_strSafeDropTerminal
        End Get
        Set
            If Not Equals(m_strSafeDropTerminal, Value) Then
                m_strSafeDropTerminal = Value
                m_blnIsDirty = True
                RaisePropertyChanged("SafeDropTerminal")
            End If
        End Set
    End Property
    Public Property SafeDropAmount As Decimal
        Get
            Return m_decSafeDropAmount
        End Get
        Set
            If Not Equals(m_decSafeDropAmount, Value) Then
                m_decSafeDropAmount = Value
                m_blnIsDirty = True
                RaisePropertyChanged("SafeDropAmount")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Bracketed column names in the same order CreateSelect and the positional reader constructor
    ''' use.
    ''' </summary>
    Public Shared ReadOnly EscapedSelectFields() As String = New String() {"[SafeDropGuid]", "[SafeDropDate]", "[SafeDropShiftID]", "[SafeDropUser]", "[SafeDropTerminal]", "[SafeDropAmount]"}

    ''' <summary>
    ''' COUNT(*) over the whole table, with no filter; the scalar comes back as an Integer, so CInt
    ''' does not change it.
    ''' </summary>
    Public Shared Function GetCount(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Integer
        Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return CInt(LoadFromScalar(scCommand))
        End Using
    End Function

    ''' <summary>
    ''' Loads every row with no filter or sort, so the list order is whatever the server returns.
    ''' </summary>
    Public Shared Function LoadAll(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsPosSafeDrop)
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Returns the single matching record, or Nothing when no row has this GUID; the value is bound
    ''' as a parameter, not placed into the SQL text.
    ''' </summary>
    Public Shared Function LoadByID(gSafeDropGuid As System.Guid, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As DbPcsPosSafeDrop
        Using scCommand As SqlCommand = CreateSelect({"[SafeDropGuid] = @SafeDropGuid"}, {CreateParam("@SafeDropGuid", SqlDbType.UniqueIdentifier, gSafeDropGuid)}, Nothing, scConnection, stTransaction)
            Return LoadFromCommand(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' New records are inserted and dirty existing ones updated; a clean existing record makes no
    ''' database call. The affected-row count is not read.
    ''' </summary>
    Public Sub Save(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing)
        If m_blnIsNew Then
            Using scCommand As SqlCommand = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scCommand)
                scCommand.ExecuteNonQuery()
                ' Clearing both flags means later calls send an UPDATE only after another setter
                ' change.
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
    ''' Only removes the database row; the flags are left as they were, and a record never saved
    ''' causes no call at all.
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
    ''' Sends only records that are new or dirty, with delete disabled, so rows missing from the
    ''' list stay in the table. Example: a list of 4 with one new, one edited and two untouched
    ''' uploads 2 rows and can return at most Inserted 1, Updated 1.
    ''' </summary>
    Public Shared Function Save(lstRecords As List(Of DbPcsPosSafeDrop), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Changes
        Dim llstChanges As New LinkedList(Of DbPcsPosSafeDrop)

        For Each oRecord In lstRecords
            If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then llstChanges.AddLast(oRecord)
        Next

        Return BulkMerge(llstChanges.ToArray(), True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Uploads every record with delete enabled and no partition fields, so every row in
    ''' PosSafeDrop whose GUID is not in the list is deleted. Example: a table of 10 rows and a list
    ''' of 7 matching plus 1 new gives Deleted 3, Inserted 1, and Updated equal to the matched
    ''' records flagged dirty.
    ''' </summary>
    Public Shared Function Sync(lstRecords As List(Of DbPcsPosSafeDrop), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Changes
        Return BulkMerge(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Deletes every row whose GUID appears in the list, whatever the records' flags, and returns
    ''' the number of rows the DELETE removed; the records' flags are not changed.
    ''' </summary>
    Public Shared Function Delete(lstRecords As List(Of DbPcsPosSafeDrop), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Integer
        Return BulkDelete(lstRecords.ToArray(), scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' The steps must run in this order on one connection: create #Source, fill it, run the MERGE,
    ''' drop #Source, then clear the flags. The temp table is created before the Try, so if creating
    ''' it fails the exception propagates and no drop is tried. A GUID that appears twice in the
    ''' array and matches an existing row for update is rejected by SQL Server's MERGE.
    ''' </summary>
    Protected Shared Function BulkMerge(atRecords As DbPcsPosSafeDrop(), blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As Changes
        Dim oResult As Changes
        Dim oException As Exception = Nothing

        CreateMergeSourceTempTable(scConnection, stTransaction)
        Try
            UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)

            Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                oResult = ProcessMerge(atRecords, scMerge, scConnection, stTransaction)
            End Using

        Catch oCaught As Exception
            oException = oCaught
        Finally
            ' Without a transaction, or after success, #Source is always dropped so the next bulk
            ' call can create it again. When a caller's transaction is in use and something
            ' failed, no further command is sent on it; a rollback by the caller also undoes the
            ' CREATE TABLE.
            If (oException Is Nothing) OrElse (stTransaction Is Nothing) Then DropSourceTempTable(scConnection, stTransaction)
        End Try

        ' Flags are cleared only after success, so after a failure the records keep their flags
        ' and a retry sends them again.
        If oException IsNot Nothing Then Throw oException

        ' Every record in the array is marked saved, including those that matched unchanged and so
        ' produced no action row.
        For Each oRecord In atRecords
            oRecord.m_blnIsNew = False
            oRecord.m_blnIsDirty = False
        Next

        Return oResult
    End Function

    ''' <summary>
    ''' Same create, upload, run and drop sequence as BulkMerge, using a #Source that holds only
    ''' GUIDs and a joined DELETE in place of MERGE.
    ''' </summary>
    Protected Shared Function BulkDelete(atRecords As DbPcsPosSafeDrop(), scConnection As SqlConnection, stTransaction As SqlTransaction) As Integer
        Dim intResult As Integer, oRow As DataRow
        Dim oException As Exception = Nothing

        CreateDeleteSourceTempTable(scConnection, stTransaction)
        Try
            Using oTable As DataTable = CreateBulkDeleteTable()
                For Each oRecord In atRecords
                    oRow = oTable.NewRow()
                    oRecord.SetRowDelete(oRow)
                    oTable.Rows.Add(oRow)
                Next

                ' Passing the caller's transaction makes the copy part of it. The copy must target
                ' the same connection, or the session-local #Source would not be found.
                Using oBulkCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    oBulkCopy.DestinationTableName = "#Source"
                    For Each oColumn As DataColumn In oTable.Columns
                        oBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(oColumn.ColumnName, oColumn.ColumnName))
                    Next
                    oBulkCopy.WriteToServer(oTable)
                End Using
            End Using

            ' The join matches equal GUIDs, and also a NULL GUID to a NULL GUID, so each listed
            ' GUID removes its matching table rows.
            Using oDelete As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                intResult = oDelete.ExecuteNonQuery()
            End Using

        Catch oCaught As Exception
            oException = oCaught
        Finally
            If (oException Is Nothing) OrElse (stTransaction Is Nothing) Then DropSourceTempTable(scConnection, stTransaction)
        End Try

        If oException IsNot Nothing Then Throw oException
        Return intResult
    End Function

    ''' <summary>
    ''' The MERGE returns one row per affected record, with the action text in column 0. Each row is
    ''' counted case-insensitively, and any other text is ignored. Example: rows INSERT, UPDATE,
    ''' INSERT give Changes(2, 1, 0) with Total 3. The record index column is read by nobody here.
    ''' </summary>
    Protected Shared Function ProcessMerge(atRecords As DbPcsPosSafeDrop(), scMerge As SqlCommand, scConnection As SqlConnection, stTransaction As SqlTransaction) As Changes
        Dim intInserted, intUpdated, intDeleted As Integer

        Using srResults As SqlDataReader = scMerge.ExecuteReader()
            Try
                Do While srResults.Read()
                    Select Case CStr(srResults(0)).ToLowerInvariant
                        Case "insert"
                            intInserted += 1
                        Case "update"
                            intUpdated += 1
                        Case "delete"
                            intDeleted += 1
                    End Select
                Loop
            Finally
                srResults.Close()
            End Try
        End Using

        Return New Changes(intInserted, intUpdated, intDeleted)
    End Function

    ''' <summary>
    ''' DataRows are added in array order, so the identity __RecordIndex__ in #Source numbers them
    ''' 0, 1, 2 and so on, matching array positions.
    ''' </summary>
    Protected Shared Sub UploadMergeRecordsToTemp(atRecords As DbPcsPosSafeDrop(), scConnection As SqlConnection, stTransaction As SqlTransaction)
        Dim oRow As DataRow

        Using oTable As DataTable = CreateBulkMergeTable()
            For Each oRecord In atRecords
                oRow = oTable.NewRow()
                oRecord.SetRowMerge(oRow)
                oTable.Rows.Add(oRow)
            Next

            Using oBulkCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                oBulkCopy.DestinationTableName = "#Source"
                ' Explicit name mappings are needed because the DataTable has 7 columns while
                ' #Source has 8, including the identity __RecordIndex__; without mappings
                ' SqlBulkCopy pairs columns by ordinal and would send the modified flag to the
                ' wrong column.
                For Each oColumn As DataColumn In oTable.Columns
                    oBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(oColumn.ColumnName, oColumn.ColumnName))
                Next
                oBulkCopy.WriteToServer(oTable)
            End Using
        End Using
    End Sub

    Protected Shared Sub CreateMergeSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
        Dim strQuery As String

        ' Column types mirror the insert parameters: DATETIME rejects dates before 1753, MONEY
        ' keeps four decimal places, and VARCHAR(MAX) stores text without Unicode. __MODIFIED__ is
        ' NOT NULL, which SetRowMerge satisfies by always writing the dirty flag.
        strQuery = "CREATE TABLE [#Source] ([SafeDropGuid] UNIQUEIDENTIFIER, [SafeDropDate] DATETIME, [SafeDropShiftID] BIGINT, [SafeDropUser] VARCHAR(MAX), [SafeDropTerminal] VARCHAR(MAX), [SafeDropAmount] MONEY, [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
        Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    Protected Shared Sub CreateDeleteSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
        Dim strQuery As String

        strQuery = "CREATE TABLE [#Source] ([SafeDropGuid] UNIQUEIDENTIFIER)"
        Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Must run on the connection and transaction that created #Source, because the temp table is
    ''' visible only in that session.
    ''' </summary>
    Protected Shared Sub DropSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
        Dim strQuery As String

        strQuery = "DROP TABLE [#Source]"
        Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub


    ''' <summary>
    ''' Column order and names must match SetRowMerge's indexes and the #Source column names, since
    ''' the bulk copy maps by name.
    ''' </summary>
    Protected Shared Function CreateBulkMergeTable() As DataTable
        Dim dtTable As New DataTable("PosSafeDrop")

        dtTable.Columns.Add("SafeDropGuid", GetType(System.Guid))
        dtTable.Columns.Add("SafeDropDate", GetType(System.DateTime))
        dtTable.Columns.Add("SafeDropShiftID", GetType(Long))
        dtTable.Columns.Add("SafeDropUser", GetType(String))
        dtTable.Columns.Add("SafeDropTerminal", GetType(String))
        dtTable.Columns.Add("SafeDropAmount", GetType(Decimal))
        dtTable.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))

        Return dtTable
    End Function

    Protected Shared Function CreateBulkDeleteTable() As DataTable
        Dim dtTable As New DataTable("PosSafeDrop")

        dtTable.Columns.Add("SafeDropGuid", GetType(System.Guid))

        Return dtTable
    End Function

    ''' <summary>
    ''' Returns the first column of the first row as an Object; callers convert it.
    ''' </summary>
    Protected Shared Function LoadFromScalar(scCommand As SqlCommand) As Object
        Return scCommand.ExecuteScalar()
    End Function
    ''' <summary>
    ''' Reads at most one row; extra rows are ignored and an empty result returns Nothing.
    ''' </summary>
    Protected Shared Function LoadFromCommand(scCommand As SqlCommand) As DbPcsPosSafeDrop
        Dim oReturn As DbPcsPosSafeDrop = Nothing

        Using srReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                If srReader.Read() Then oReturn = New DbPcsPosSafeDrop(srReader)
            Finally
                srReader.Close()
            End Try
        End Using

        Return oReturn
    End Function

    ''' <summary>
    ''' Builds one record per row with the positional constructor, so the command must select
    ''' columns in CreateSelect's order; no rows gives an empty list, not Nothing.
    ''' </summary>
    Protected Shared Function LoadFromCommandList(scCommand As SqlCommand) As List(Of DbPcsPosSafeDrop)
        Dim oReturn As New List(Of DbPcsPosSafeDrop)

        Using srReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                Do While srReader.Read()
                    oReturn.Add(New DbPcsPosSafeDrop(srReader))
                Loop
            Finally
                srReader.Close()
            End Try
        End Using

        Return oReturn
    End Function

    ''' <summary>
    ''' Sets the SQL type explicitly so the value is not sent with a type inferred from the .NET
    ''' object.
    ''' </summary>
    Protected Shared Function CreateParam(strName As String, sdtType As SqlDbType, objValue As Object) As SqlParameter
        Return New SqlParameter(strName, sdtType) With {
            .Value = objValue
        }
    End Function

    ''' <summary>
    ''' Same filter handling as CreateSelect, but returns a COUNT(*) command; the caller owns and
    ''' disposes the command.
    ''' </summary>
    Protected Shared Function CreateCount(astrWhere As String(), aspParams As SqlParameter(), scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strQuery As String

        strQuery = "SELECT COUNT(*)" & vbCrLf &
                   "FROM [PosSafeDrop]"
        ' Each clause is wrapped in parentheses and joined with AND, e.g. {"A = @A", "B > 0"}
        ' becomes WHERE (A = @A) AND (B > 0). Clause text goes into the SQL as written, so values
        ' belong in aspParams.
        If (astrWhere IsNot Nothing) AndAlso (astrWhere.Length > 0) Then
            strQuery &= vbCrLf & "WHERE (" & String.Join(")" & vbCrLf &
                                                         "AND (", astrWhere) & ")"
        End If
        Dim scCommand As New SqlCommand(strQuery, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        If (aspParams IsNot Nothing) AndAlso (aspParams.Length > 0) Then scCommand.Parameters.AddRange(aspParams)

        Return scCommand
    End Function

    ''' <summary>
    ''' A limit of -1 means no TOP clause.
    ''' </summary>
    Protected Shared Function CreateSelect(astrWhere As String(), aspParams As SqlParameter(), astrSort As String(), scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)
    End Function

    Protected Shared Function CreateSelect(astrWhere As String(), aspParams As SqlParameter(), astrSort As String(), intLimit As Integer, scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strQuery As String

        ' Any negative limit omits TOP; 0 produces TOP (0), which returns no rows, and 5 produces
        ' TOP (5).
        If intLimit < 0 Then
            strQuery = "SELECT "
        Else
            strQuery = "SELECT TOP (" & intLimit & ") "
        End If

        strQuery &= "[SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount]" & vbCrLf &
                    "FROM [PosSafeDrop]"
        If (astrWhere IsNot Nothing) AndAlso (astrWhere.Length > 0) Then
            strQuery &= vbCrLf & "WHERE (" & String.Join(")" & vbCrLf &
                                                         "AND (", astrWhere) & ")"
        End If
        ' Sort entries are joined with commas as written, e.g. {"[SafeDropDate] DESC"} gives ORDER
        ' BY [SafeDropDate] DESC.
        If (astrSort IsNot Nothing) AndAlso (astrSort.Length > 0) Then
            strQuery &= vbCrLf & "ORDER BY " & String.Join(", ", astrSort)
        End If
        Dim scCommand As New SqlCommand(strQuery, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        If (aspParams IsNot Nothing) AndAlso (aspParams.Length > 0) Then scCommand.Parameters.AddRange(aspParams)

        Return scCommand
    End Function

    ''' <summary>
    ''' Builds a command with empty typed parameters; SetParamsInsert then fills them by index
    ''' before execution.
    ''' </summary>
    Protected Shared Function CreateInsert(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strQuery As String

        strQuery = "INSERT INTO [PosSafeDrop] ([SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount])" & vbCrLf &
                   "VALUES (@SafeDropGuid, @SafeDropDate, @SafeDropShiftID, @SafeDropUser, @SafeDropTerminal, @SafeDropAmount)"

        Dim scCommand As New SqlCommand(strQuery, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        ' The order of these Add calls fixes the indexes SetParamsInsert writes to; reordering
        ' them would put values into the wrong parameters.
        scCommand.Parameters.Add("@SafeDropGuid", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@SafeDropDate", SqlDbType.DateTime)
        scCommand.Parameters.Add("@SafeDropShiftID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@SafeDropUser", SqlDbType.VarChar)
        scCommand.Parameters.Add("@SafeDropTerminal", SqlDbType.VarChar)
        scCommand.Parameters.Add("@SafeDropAmount", SqlDbType.Money)

        Return scCommand
    End Function

    ''' <summary>
    ''' The GUID is only used in the WHERE clause, so an UPDATE never changes a row's key.
    ''' </summary>
    Protected Shared Function CreateUpdate(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strQuery As String

        strQuery = "UPDATE [PosSafeDrop]" & vbCrLf &
                   "SET [SafeDropDate] = @SafeDropDate, [SafeDropShiftID] = @SafeDropShiftID, [SafeDropUser] = @SafeDropUser, [SafeDropTerminal] = @SafeDropTerminal, [SafeDropAmount] = @SafeDropAmount" & vbCrLf &
                   "WHERE ([SafeDropGuid] = @SafeDropGuid)"

        Dim scCommand As New SqlCommand(strQuery, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        ' Added in the insert order so SetParamsUpdate can use the same indexes; parameters bind
        ' by name, so their place in the SQL text does not matter.
        scCommand.Parameters.Add("@SafeDropGuid", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@SafeDropDate", SqlDbType.DateTime)
        scCommand.Parameters.Add("@SafeDropShiftID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@SafeDropUser", SqlDbType.VarChar)
        scCommand.Parameters.Add("@SafeDropTerminal", SqlDbType.VarChar)
        scCommand.Parameters.Add("@SafeDropAmount", SqlDbType.Money)

        Return scCommand
    End Function

    ''' <summary>
    ''' Deletes by GUID alone; the single parameter is filled by SetParamsDelete at index 0.
    ''' </summary>
    Protected Shared Function CreateDelete(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strQuery As String

        strQuery = "DELETE FROM [PosSafeDrop]" & vbCrLf &
                   "WHERE [SafeDropGuid] = @SafeDropGuid"

        Dim scCommand As New SqlCommand(strQuery, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@SafeDropGuid", SqlDbType.UniqueIdentifier)

        Return scCommand
    End Function

    ''' <summary>
    ''' Assembles one MERGE batch whose clauses depend on the three flags, and returns a command
    ''' that yields one row per affected record.
    ''' </summary>
    Protected Shared Function CreateBulkMerge(blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, astrPartitionFields As String(), scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strQuery As String

        ' The ON clause matches equal non-null GUIDs, or two NULL GUIDs, since a plain equality
        ' never matches NULL. Example: a source row whose GUID equals a table row's GUID is
        ' matched; a source GUID not present in the table is not matched by target.
        strQuery = "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbCrLf &
                   "MERGE INTO [PosSafeDrop] AS d" & vbCrLf &
                   "USING [#Source] AS s" & vbCrLf &
                   "ON (((d.[SafeDropGuid] IS NOT NULL AND s.[SafeDropGuid] IS NOT NULL AND d.[SafeDropGuid] = s.[SafeDropGuid]) OR (d.[SafeDropGuid] IS NULL AND s.[SafeDropGuid] IS NULL)))" & vbCrLf

        ' Each partition field adds a d.field = s.field condition to the match; every call in this
        ' class passes Nothing, so this branch is not taken here.
        If (astrPartitionFields IsNot Nothing) AndAlso (astrPartitionFields.Length > 0) Then
            strQuery &= "AND (" & String.Join(") AND (", (From strField As String In astrPartitionFields Select "d." & EscapeSqlName(strField) & " = s." & EscapeSqlName(strField)).ToArray()) & ")" & vbCrLf
        End If

        If blnInsert Then
            strQuery &= "WHEN NOT MATCHED BY TARGET" & vbCrLf &
                        "    THEN INSERT ([SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount])" & vbCrLf &
                        "    VALUES (s.[SafeDropGuid], s.[SafeDropDate], s.[SafeDropShiftID], s.[SafeDropUser], s.[SafeDropTerminal], s.[SafeDropAmount])" & vbCrLf
        End If

        ' With partition fields, only target rows whose fields equal parameters named @field are
        ' deleted, and the caller must add those parameters to the command; without them, every
        ' unmatched table row is deleted.
        If blnDelete Then
            If (astrPartitionFields IsNot Nothing) AndAlso (astrPartitionFields.Length > 0) Then
                strQuery &= "WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", (From strField As String In astrPartitionFields Select "d." & EscapeSqlName(strField) & " = @" & strField).ToArray()) & ")" & vbCrLf
            Else
                strQuery &= "WHEN NOT MATCHED BY SOURCE" & vbCrLf
            End If
            strQuery &= "    THEN DELETE" & vbCrLf
        End If

        ' Matched rows update only when the uploaded modified flag is 1, so clean records in a
        ' Sync produce no UPDATE and no output row.
        If blnUpdate Then
            strQuery &= "WHEN MATCHED AND " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & vbCrLf &
                        "    THEN UPDATE SET d.[SafeDropDate] = s.[SafeDropDate], d.[SafeDropShiftID] = s.[SafeDropShiftID], d.[SafeDropUser] = s.[SafeDropUser], d.[SafeDropTerminal] = s.[SafeDropTerminal], d.[SafeDropAmount] = s.[SafeDropAmount]" & vbCrLf
        End If

        ' $action yields INSERT, UPDATE or DELETE for each affected row, paired with the source's
        ' record index, which is NULL for deletes because they have no source row. The rows are
        ' gathered in @Output and returned by the final SELECT.
        strQuery &= "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbCrLf &
                    "SELECT * FROM @Output"

        Return New SqlCommand(strQuery, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
    End Function

    Protected Shared Function CreateBulkDelete(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strQuery As String

        ' Joins on the same GUID rule as the MERGE, NULL matching NULL included, so only rows
        ' listed in #Source are removed.
        strQuery = "DELETE d" & vbCrLf &
                   "FROM [PosSafeDrop] d" & vbCrLf &
                   "INNER JOIN [#Source] s ON (((d.[SafeDropGuid] IS NOT NULL AND s.[SafeDropGuid] IS NOT NULL AND d.[SafeDropGuid] = s.[SafeDropGuid]) OR (d.[SafeDropGuid] IS NULL AND s.[SafeDropGuid] IS NULL)))"

        Return New SqlCommand(strQuery, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
    End Function

    ''' <summary>
    ''' Wraps a name in brackets and doubles any closing bracket, e.g. a]b becomes [a]]b].
    ''' </summary>
    Protected Shared Function EscapeSqlName(strName As String) As String
        Return "[" & strName.Replace("]", "]]") & "]"
    End Function

    ''' <summary>
    ''' Sums the amounts of all drops for one shift. Example: drops of 50 and 25.50 give 75.50. A
    ''' shift with no rows makes SUM return NULL, which arrives as DBNull and yields 0.
    ''' </summary>
    Public Shared Function GetShiftSafeDropTotal(lngShiftID As Long, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Decimal
        Dim strQuery As String = "SELECT SUM([SafeDropAmount]) FROM [PosSafeDrop] WHERE [SafeDropShiftID] = @SafeDropShiftID"
        Dim objResult As Object

        Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
            ' AddWithValue infers BIGINT from the Long argument, matching the column type.
            scCommand.Parameters.AddWithValue("@SafeDropShiftID", lngShiftID)
            objResult = scCommand.ExecuteScalar()
            ' A result that is null, DBNull or cannot be converted to Decimal falls through to 0,
            ' so callers cannot tell no drops from a zero total.
            If (objResult IsNot Nothing) AndAlso (Not TypeOf objResult Is DBNull) Then
                Try
                    Return CDec(objResult)
                Catch
                End Try
            End If
        End Using

        Return 0D
    End Function

    ''' <summary>
    ''' Maps each field to its column position in a given reader, so the public reader constructor
    ''' can read result sets whose columns come in any order or carry a name prefix.
    ''' </summary>
    Public NotInheritable Class Ordinals
        Public Sub New(drReader As SqlDataReader, Optional strFieldPrefix As String = Nothing)
            Dim lstReaderFields As New List(Of String)

            ' Names are lowercased once so the lookups below ignore case.
            For intField As Integer = 0 To (drReader.FieldCount - 1)
                lstReaderFields.Add(drReader.GetName(intField).ToLower())
            Next

            ' IndexOf returns the first match or -1 when the column is absent. Example: with
            ' prefix "sd_", a column named SD_SafeDropAmount is found, while a reader without it
            ' gives -1 and that field is skipped.
            FieldSafeDropGuid = lstReaderFields.IndexOf((If(strFieldPrefix, String.Empty) & "SafeDropGuid").ToLower())
            FieldSafeDropDate = lstReaderFields.IndexOf((If(strFieldPrefix, String.Empty) & "SafeDropDate").ToLower())
            FieldSafeDropShiftID = lstReaderFields.IndexOf((If(strFieldPrefix, String.Empty) & "SafeDropShiftID").ToLower())
            FieldSafeDropUser = lstReaderFields.IndexOf((If(strFieldPrefix, String.Empty) & "SafeDropUser").ToLower())
            FieldSafeDropTerminal = lstReaderFields.IndexOf((If(strFieldPrefix, String.Empty) & "SafeDropTerminal").ToLower())
            FieldSafeDropAmount = lstReaderFields.IndexOf((If(strFieldPrefix, String.Empty) & "SafeDropAmount").ToLower())
        End Sub

        Public FieldSafeDropGuid As Integer
        Public FieldSafeDropDate As Integer
        Public FieldSafeDropShiftID As Integer
        Public FieldSafeDropUser As Integer
        Public FieldSafeDropTerminal As Integer
        Public FieldSafeDropAmount As Integer
    End Class


    ''' <summary>
    ''' Async form of GetCount; the command stays alive until the awaited scalar returns.
    ''' </summary>
    Public Shared Async Function GetCountAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return CInt(Await LoadFromScalarAsync(scCommand))
        End Using
    End Function

    Public Shared Async Function LoadAllAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of List(Of DbPcsPosSafeDrop))
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return (Await LoadFromCommandListAsync(scCommand))
        End Using
    End Function

    Public Shared Async Function LoadByIDAsync(gSafeDropGuid As System.Guid, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of DbPcsPosSafeDrop)
        Using scCommand As SqlCommand = CreateSelect({"[SafeDropGuid] = @SafeDropGuid"}, {CreateParam("@SafeDropGuid", SqlDbType.UniqueIdentifier, gSafeDropGuid)}, Nothing, scConnection, stTransaction)
            Return (Await LoadFromCommandAsync(scCommand))
        End Using
    End Function

    ''' <summary>
    ''' Async form of Save with the same flag rules: INSERT when new, UPDATE when dirty, otherwise
    ''' no call.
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
    ''' Async form of Delete; records still marked new are skipped and the flags are not changed.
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
    ''' Like Save for lists: only new or dirty records are merged, and rows missing from the list
    ''' are not deleted.
    ''' </summary>
    Public Shared Async Function SaveAsync(lstRecords As List(Of DbPcsPosSafeDrop), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
        Dim llstChanges As New LinkedList(Of DbPcsPosSafeDrop)

        For Each oRecord In lstRecords
            If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then llstChanges.AddLast(oRecord)
        Next

        Return (Await BulkMergeAsync(llstChanges.ToArray(), True, True, False, scConnection, stTransaction))
    End Function

    ''' <summary>
    ''' Deletes every table row whose GUID is absent from the list, exactly as Sync does.
    ''' </summary>
    Public Shared Async Function SyncAsync(lstRecords As List(Of DbPcsPosSafeDrop), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
        Return (Await BulkMergeAsync(lstRecords.ToArray(), True, True, True, scConnection, stTransaction))
    End Function

    Public Shared Async Function DeleteAsync(lstRecords As List(Of DbPcsPosSafeDrop), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        Return (Await BulkDeleteAsync(lstRecords.ToArray(), scConnection, stTransaction))
    End Function

    ''' <summary>
    ''' Same step order and flag handling as BulkMerge, with the create, upload and merge steps
    ''' awaited.
    ''' </summary>
    Protected Shared Async Function BulkMergeAsync(atRecords As DbPcsPosSafeDrop(), blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As Task(Of Changes)
        Dim oResult As Changes
        Dim oException As Exception = Nothing

        Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)
        Try
            Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)

            Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                oResult = (Await ProcessMergeAsync(atRecords, scMerge, scConnection, stTransaction))
            End Using

        Catch oCaught As Exception
            oException = oCaught
        Finally
            ' The drop runs through the synchronous DropSourceTempTable here, so it blocks the
            ' calling thread for that one command.
            If (oException Is Nothing) OrElse (stTransaction Is Nothing) Then DropSourceTempTable(scConnection, stTransaction)
        End Try

        If oException IsNot Nothing Then Throw oException

        For Each oRecord In atRecords
            oRecord.m_blnIsNew = False
            oRecord.m_blnIsDirty = False
        Next

        Return oResult
    End Function

    ''' <summary>
    ''' Async form of BulkDelete: the GUID-only #Source, the bulk copy and the joined DELETE are
    ''' awaited, and the drop in Finally runs synchronously.
    ''' </summary>
    Protected Shared Async Function BulkDeleteAsync(atRecords As DbPcsPosSafeDrop(), scConnection As SqlConnection, stTransaction As SqlTransaction) As Task(Of Integer)
        Dim intResult As Integer, oRow As DataRow
        Dim oException As Exception = Nothing

        Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)
        Try
            Using oTable As DataTable = CreateBulkDeleteTable()
                For Each oRecord In atRecords
                    oRow = oTable.NewRow()
                    oRecord.SetRowDelete(oRow)
                    oTable.Rows.Add(oRow)
                Next

                Using oBulkCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    oBulkCopy.DestinationTableName = "#Source"
                    For Each oColumn As DataColumn In oTable.Columns
                        oBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(oColumn.ColumnName, oColumn.ColumnName))
                    Next
                    Await oBulkCopy.WriteToServerAsync(oTable)
                End Using
            End Using

            Using oDelete As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                intResult = (Await oDelete.ExecuteNonQueryAsync())
            End Using

        Catch oCaught As Exception
            oException = oCaught
        Finally
            If (oException Is Nothing) OrElse (stTransaction Is Nothing) Then DropSourceTempTable(scConnection, stTransaction)
        End Try

        If oException IsNot Nothing Then Throw oException
        Return intResult
    End Function

    ''' <summary>
    ''' Counts output rows exactly as ProcessMerge does, reading them with ReadAsync.
    ''' </summary>
    Protected Shared Async Function ProcessMergeAsync(atRecords As DbPcsPosSafeDrop(), scMerge As SqlCommand, scConnection As SqlConnection, stTransaction As SqlTransaction) As Task(Of Changes)
        Dim intInserted, intUpdated, intDeleted As Integer

        Using srResults As SqlDataReader = (Await scMerge.ExecuteReaderAsync())
            Try
                Do While (Await srResults.ReadAsync())
                    Select Case CStr(srResults(0)).ToLowerInvariant
                        Case "insert"
                            intInserted += 1
                        Case "update"
                            intUpdated += 1
                        Case "delete"
                            intDeleted += 1
                    End Select
                Loop
            Finally
                srResults.Close()
            End Try
        End Using

        Return New Changes(intInserted, intUpdated, intDeleted)
    End Function

    ''' <summary>
    ''' Builds the same DataTable and name mappings as UploadMergeRecordsToTemp; only the server
    ''' write is awaited.
    ''' </summary>
    Protected Shared Async Function UploadMergeRecordsToTempAsync(atRecords As DbPcsPosSafeDrop(), scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
        Dim oRow As DataRow

        Using oTable As DataTable = CreateBulkMergeTable()
            For Each oRecord In atRecords
                oRow = oTable.NewRow()
                oRecord.SetRowMerge(oRow)
                oTable.Rows.Add(oRow)
            Next

            Using oBulkCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                oBulkCopy.DestinationTableName = "#Source"
                For Each oColumn As DataColumn In oTable.Columns
                    oBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(oColumn.ColumnName, oColumn.ColumnName))
                Next
                Await oBulkCopy.WriteToServerAsync(oTable)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Creates the same #Source schema as the synchronous version; both must change together with
    ''' CreateBulkMergeTable.
    ''' </summary>
    Protected Shared Async Function CreateMergeSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
        Dim strQuery As String

        strQuery = "CREATE TABLE [#Source] ([SafeDropGuid] UNIQUEIDENTIFIER, [SafeDropDate] DATETIME, [SafeDropShiftID] BIGINT, [SafeDropUser] VARCHAR(MAX), [SafeDropTerminal] VARCHAR(MAX), [SafeDropAmount] MONEY, [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
        Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' GUID-only #Source for BulkDeleteAsync; it must match CreateBulkDeleteTable's single column.
    ''' </summary>
    Protected Shared Async Function CreateDeleteSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
        Dim strQuery As String

        strQuery = "CREATE TABLE [#Source] ([SafeDropGuid] UNIQUEIDENTIFIER)"
        Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Async form of DropSourceTempTable; the async bulk methods above call the synchronous version
    ''' in their Finally blocks instead.
    ''' </summary>
    Protected Shared Async Function DropSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
        Dim strQuery As String

        strQuery = "DROP TABLE [#Source]"
        Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Returns the first column of the first row, or Nothing when the query yields no rows.
    ''' </summary>
    Protected Shared Async Function LoadFromScalarAsync(scCommand As SqlCommand) As Task(Of Object)
        Return Await scCommand.ExecuteScalarAsync()
    End Function

    ''' <summary>
    ''' Like LoadFromCommand: only the first row becomes a record, and an empty result returns
    ''' Nothing.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandAsync(scCommand As SqlCommand) As Task(Of DbPcsPosSafeDrop)
        Dim oReturn As DbPcsPosSafeDrop = Nothing

        Using srReader As SqlDataReader = (Await scCommand.ExecuteReaderAsync())
            Try
                If Await srReader.ReadAsync() Then oReturn = New DbPcsPosSafeDrop(srReader)
            Finally
                srReader.Close()
            End Try
        End Using

        Return oReturn
    End Function

    ''' <summary>
    ''' Like LoadFromCommandList: the reader's columns must be in CreateSelect's order, and an empty
    ''' result gives an empty list.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandListAsync(scCommand As SqlCommand) As Task(Of List(Of DbPcsPosSafeDrop))
        Dim oReturn As New List(Of DbPcsPosSafeDrop)

        Using srReader As SqlDataReader = (Await scCommand.ExecuteReaderAsync())
            Try
                Do While (Await srReader.ReadAsync())
                    oReturn.Add(New DbPcsPosSafeDrop(srReader))
                Loop
            Finally
                srReader.Close()
            End Try
        End Using

        Return oReturn
    End Function

End Class
