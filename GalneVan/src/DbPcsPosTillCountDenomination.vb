' Maps rows of the PosTillCountDenominations table to objects that track whether they are new or
' edited, and reads and writes them with plain SQL commands. Single-record calls build a command,
' fill its parameters by position from the fields and run it. List calls create a session temp
' table named #Source, upload rows into it with SqlBulkCopy, run one MERGE or joined DELETE
' against it, then drop it. The new and dirty flags decide what Save sends, and bulk merges write
' generated IDs back to the records through the temp table's row index. The last section repeats
' the loading, saving and bulk steps as Async methods in the same order.
Imports System.Data.SqlClient

''' <summary>
''' One instance stands for one denomination row; PropertyChanged lets bound views see edits made
''' through the properties and IDs assigned by Save or a bulk merge.
''' </summary>
Public Class DbPcsPosTillCountDenomination
    Implements ComponentModel.INotifyPropertyChanged

    Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' CommandTimeout counts seconds, so 30 allows 30 seconds per command.
    ''' </summary>
    Public Const SQLTIMEOUT As Integer = 30
    ''' <summary>
    ''' Name of the extra bit column in #Source that carries each record's dirty flag; the MERGE
    ''' only updates matched rows where it is 1, so unchanged records are matched but left as they
    ''' are.
    ''' </summary>
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

    ''' <summary>
    ''' Key supplied by the database, since inserts leave it out and read it back; it stays 0 on a
    ''' new object until an insert or a load sets it.
    ''' </summary>
    Private m_intDenominationID As Integer
    Private m_strName As String
    Private m_decValue As Decimal
    Private m_intSortIndex As Integer
    ''' <summary>
    ''' Nullable because the column may hold NULL; an empty value is sent as DBNull by the parameter
    ''' and row writers.
    ''' </summary>
    Private m_decCoinWeight As Nullable(Of Decimal)

    ''' <summary>
    ''' True only for objects made by the parameterless constructor, until a save or bulk merge
    ''' succeeds; while true, Save inserts instead of updating and Delete sends nothing.
    ''' </summary>
    Private m_blnIsNew As Boolean
    ''' <summary>
    ''' Set by the Name, Value, SortIndex and CoinWeight setters when the value really changes;
    ''' cleared after a successful save or bulk merge.
    ''' </summary>
    Private m_blnIsDirty As Boolean

    ''' <summary>
    ''' Bracketed column names in the order CreateSelect lists them and the positional reader
    ''' constructor reads them.
    ''' </summary>
    Public Shared ReadOnly EscapedSelectFields As String() = {"[DenominationID]", "[Name]", "[Value]", "[SortIndex]", "[CoinWeight]"}

    Public Property DenominationID As Integer
        Get
            Return m_intDenominationID
        End Get
        Set(ByVal value As Integer)
            ' Object.Equals compares the boxed values, so setting the same number raises no event;
            ' this setter does not set the dirty flag, so changing only the ID makes Save send no
            ' update.
            If Not ([Object].Equals(m_intDenominationID, value)) Then
                m_intDenominationID = value
                Me.RaisePropertyChanged("DenominationID")
            End If
        End Set
    End Property

    Public Property Name As String
        Get
            Return m_strName
        End Get
        Set(ByVal value As String)
            ' Equals accepts Nothing on both sides, so setting Nothing over Nothing counts as
            ' unchanged and raises nothing.
            If Not ([Object].Equals(m_strName, value)) Then
                m_strName = value
                m_blnIsDirty = True
                Me.RaisePropertyChanged("Name")
            End If
        End Set
    End Property

    Public Property Value As Decimal
        Get
            Return m_decValue
        End Get
        Set(ByVal value As Decimal)
            If Not ([Object].Equals(m_decValue, value)) Then
                m_decValue = value
                m_blnIsDirty = True
                Me.RaisePropertyChanged("Value")
            End If
        End Set
    End Property

    Public Property SortIndex As Integer
        Get
            Return m_intSortIndex
        End Get
        Set(ByVal value As Integer)
            If Not ([Object].Equals(m_intSortIndex, value)) Then
                m_intSortIndex = value
                m_blnIsDirty = True
                Me.RaisePropertyChanged("SortIndex")
            End If
        End Set
    End Property

    Public Property CoinWeight As Nullable(Of Decimal)
        Get
            Return m_decCoinWeight
        End Get
        Set(ByVal value As Nullable(Of Decimal))
            ' An empty Decimal? boxes to Nothing, so clearing an already empty weight compares
            ' equal and leaves the record clean.
            If Not ([Object].Equals(m_decCoinWeight, value)) Then
                m_decCoinWeight = value
                m_blnIsDirty = True
                Me.RaisePropertyChanged("CoinWeight")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Marks the object as not yet stored, so the first Save inserts it and Delete skips it.
    ''' </summary>
    Public Sub New()
        m_blnIsNew = True
    End Sub

    ''' <summary>
    ''' Reads by fixed position, so the reader's columns must come in CreateSelect's order: ID,
    ''' Name, Value, SortIndex, CoinWeight. Objects built here are neither new nor dirty, so Save
    ''' does nothing until a property changes.
    ''' </summary>
    Protected Sub New(ByVal drReader As SqlDataReader)
        m_intDenominationID = drReader(0)
        m_strName = drReader(1)
        m_decValue = drReader(2)
        m_intSortIndex = drReader(3)
        ' IsDBNull is checked first because a database NULL cannot be converted to Decimal; NULL
        ' becomes an empty Decimal?.
        m_decCoinWeight = If(drReader.IsDBNull(4), New Decimal?, CDec(drReader(4)))
    End Sub

    ''' <summary>
    ''' Reads only the columns Ordinals found; a field whose ordinal is -1 keeps its default, such
    ''' as 0 or Nothing, so queries with fewer or prefixed columns can still be read. Objects built
    ''' here are neither new nor dirty.
    ''' </summary>
    Public Sub New(ByVal drReader As SqlDataReader, ByVal oOrdinals As Ordinals)
        If oOrdinals.FieldDenominationID > -1 Then
            m_intDenominationID = drReader(oOrdinals.FieldDenominationID)
        End If
        If oOrdinals.FieldName > -1 Then
            m_strName = drReader(oOrdinals.FieldName)
        End If
        If oOrdinals.FieldValue > -1 Then
            m_decValue = drReader(oOrdinals.FieldValue)
        End If
        If oOrdinals.FieldSortIndex > -1 Then
            m_intSortIndex = drReader(oOrdinals.FieldSortIndex)
        End If
        If oOrdinals.FieldCoinWeight > -1 Then
            m_decCoinWeight = If(drReader.IsDBNull(oOrdinals.FieldCoinWeight), New Decimal?, CDec(drReader(oOrdinals.FieldCoinWeight)))
        End If
    End Sub

    Protected Sub RaisePropertyChanged(ByVal strPropertyName As String)
        ' Raised from setters and from ID assignment after inserts and merges, always with the
        ' property's own name.
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(strPropertyName))
    End Sub

    ''' <summary>
    ''' Fills parameters by index, so the order must match CreateInsert's Add calls: Name, Value,
    ''' SortIndex, CoinWeight; the ID is left out because the database creates it.
    ''' </summary>
    Protected Sub SetParamsInsert(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_strName
        scCommand.Parameters(1).Value = m_decValue
        scCommand.Parameters(2).Value = m_intSortIndex
        ' If with a nullable first operand returns the boxed value when it has one and
        ' DBNull.Value when empty, which ADO.NET sends as SQL NULL.
        scCommand.Parameters(3).Value = If(Me.m_decCoinWeight, DBNull.Value)
    End Sub

    ''' <summary>
    ''' Index 0 is the key used in the WHERE clause; indexes 1 to 4 follow CreateUpdate's Add order,
    ''' so reordering either side swaps values between columns.
    ''' </summary>
    Protected Sub SetParamsUpdate(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_intDenominationID
        scCommand.Parameters(1).Value = m_strName
        scCommand.Parameters(2).Value = m_decValue
        scCommand.Parameters(3).Value = m_intSortIndex
        scCommand.Parameters(4).Value = If(Me.m_decCoinWeight, DBNull.Value)
    End Sub

    Protected Sub SetParamsDelete(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_intDenominationID
    End Sub

    ''' <summary>
    ''' Writes by column position into a row from CreateBulkMergeTable; index 5 is the modified flag
    ''' that decides whether a matched table row is updated.
    ''' </summary>
    Protected Sub SetRowMerge(ByVal drRow As DataRow)
        drRow(0) = m_intDenominationID
        drRow(1) = m_strName
        drRow(2) = m_decValue
        drRow(3) = m_intSortIndex
        drRow(4) = If(Me.m_decCoinWeight, DBNull.Value)
        drRow(5) = m_blnIsDirty
    End Sub

    Protected Sub SetRowDelete(ByVal drRow As DataRow)
        ' Only the key is needed, since the bulk delete joins on it alone.
        drRow(0) = m_intDenominationID
    End Sub

    ' ===== BEGIN DO NOT MODIFY SECTION =====

    Public Shared Function GetCount(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Integer
        ' Counts the whole table with no filter; the Object from ExecuteScalar is converted to
        ' Integer on return.
        Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromScalar(scCommand)
        End Using
    End Function

    Public Shared Function LoadAll(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As List(Of DbPcsPosTillCountDenomination)
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    Public Shared Function LoadByID(ByVal intDenominationID As Integer, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As DbPcsPosTillCountDenomination
        ' The ID is passed as a typed parameter rather than pasted into the SQL; LoadFromCommand
        ' returns Nothing when no row has that ID.
        Using scCommand As SqlCommand = CreateSelect({"[DenominationID] = @DenominationID"}, {CreateParam("@DenominationID", SqlDbType.Int, intDenominationID)}, Nothing, scConnection, stTransaction)
            Return LoadFromCommand(scCommand)
        End Using
    End Function

    Public Sub Save(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)
        ' New records are inserted and take the generated ID; dirty ones are updated by ID;
        ' records that are neither send nothing. The flags are cleared only after the command runs
        ' without an exception, so a failed save can be retried.
        If m_blnIsNew Then
            Using scCommand As SqlCommand = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scCommand)
                Using drReader As SqlDataReader = scCommand.ExecuteReader
                    Try
                        If drReader.Read Then
                            ' Setting through the property raises PropertyChanged for the new ID;
                            ' if no row comes back the ID keeps its old value.
                            DenominationID = drReader(0)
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
                scCommand.ExecuteNonQuery()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        End If
    End Sub

    Public Sub Delete(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)
        ' A record that was never saved has no row, so nothing is sent; the flags are left as they
        ' are after the delete.
        If Not m_blnIsNew Then
            Using scCommand As SqlCommand = CreateDelete(scConnection, stTransaction)
                SetParamsDelete(scCommand)
                scCommand.ExecuteNonQuery()
            End Using
        End If
    End Sub

    Public Shared Function Save(ByVal lstRecords As List(Of DbPcsPosTillCountDenomination), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Changes
        ' Collects only new or dirty records; with none, the temp table is still created, merged
        ' from and dropped, and every count comes back zero.
        Dim llChangedRecords As New LinkedList(Of DbPcsPosTillCountDenomination)
        For Each tRecord As DbPcsPosTillCountDenomination In lstRecords
            If tRecord.m_blnIsNew OrElse tRecord.m_blnIsDirty Then
                llChangedRecords.AddLast(tRecord)
            End If
        Next
        ' Insert and update are on and delete is off, so table rows missing from the list are
        ' kept.
        Return BulkMerge(llChangedRecords.ToArray, True, True, False, scConnection, stTransaction)
    End Function

    Public Shared Function Sync(ByVal lstRecords As List(Of DbPcsPosTillCountDenomination), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Changes
        ' Sends every record and turns delete on, so any table row whose ID is not in the list is
        ' removed; for example a table with IDs 1, 2 and 3 and a list holding 1 and 3 loses row 2.
        ' Matched records are still updated only when dirty.
        Return BulkMerge(lstRecords.ToArray, True, True, True, scConnection, stTransaction)
    End Function

    Public Shared Function Delete(ByVal lstRecords As List(Of DbPcsPosTillCountDenomination), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Integer
        ' Deletes by the records' IDs in one joined statement and returns how many table rows were
        ' removed; the objects keep their flags.
        Return BulkDelete(lstRecords.ToArray, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' The steps must run in this order on one connection and transaction, because #Source is a
    ''' session temp table that the upload, the MERGE and the drop all address by name.
    ''' </summary>
    Protected Shared Function BulkMerge(ByVal atRecords As DbPcsPosTillCountDenomination(), ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Changes
        Dim oException As Exception = Nothing
        ' Created before the Try, so if creation fails nothing is dropped and the error passes
        ' straight out.
        CreateMergeSourceTempTable(scConnection, stTransaction)
        Try
            UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)
            Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                BulkMerge = ProcessMerge(atRecords, scMerge, scConnection, stTransaction)
            End Using
        Catch oEx As Exception
            ' The exception is held so the drop in Finally can run first; it is thrown again after
            ' the Try.
            oException = oEx
        Finally
            ' When a caller's transaction is open and a step failed, the drop is skipped and
            ' #Source stays on the connection; otherwise the table is dropped.
            If oException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try
        If Not oException Is Nothing Then Throw oException
        ' Reached only when the whole merge succeeded; every uploaded record is marked stored and
        ' clean, including matched ones the MERGE left unchanged.
        For Each tRecord As DbPcsPosTillCountDenomination In atRecords
            tRecord.m_blnIsNew = False
            tRecord.m_blnIsDirty = False
        Next
    End Function

    Protected Shared Function BulkDelete(ByVal atRecords As DbPcsPosTillCountDenomination(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Integer
        Dim oException As Exception = Nothing
        ' Uses a one-column #Source with the same fixed name, so it cannot run while a merge's
        ' #Source exists on this connection.
        CreateDeleteSourceTempTable(scConnection, stTransaction)
        Try
            ' The DataTable column names must equal the #Source column names, because the mappings
            ' below pair columns by name.
            Using odtData As DataTable = CreateBulkDeleteTable()
                Dim odrRow As DataRow
                For Each tRecord As DbPcsPosTillCountDenomination In atRecords
                    odrRow = odtData.NewRow
                    tRecord.SetRowDelete(odrRow)
                    odtData.Rows.Add(odrRow)
                Next
                ' Passing the transaction lets the upload see the temp table and join the caller's
                ' unit of work.
                Using obcUploader As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    obcUploader.DestinationTableName = "#Source"
                    For Each odcColumn As DataColumn In odtData.Columns
                        obcUploader.ColumnMappings.Add(New SqlBulkCopyColumnMapping(odcColumn.ColumnName, odcColumn.ColumnName))
                    Next
                    obcUploader.WriteToServer(odtData)
                End Using
            End Using
            Using scDelete As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                ' ExecuteNonQuery gives the number of table rows deleted, so IDs that match no row
                ' add nothing to the result.
                Return scDelete.ExecuteNonQuery
            End Using
        Catch oEx As Exception
            oException = oEx
        Finally
            If oException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try
        ' Only reached on failure, since success returns from inside the Try.
        If Not oException Is Nothing Then Throw oException
    End Function

    ''' <summary>
    ''' Reads the rows produced by CreateBulkMerge's OUTPUT clause, each holding the new or matched
    ''' ID, the action name and the source row index, and counts them by action.
    ''' </summary>
    Protected Shared Function ProcessMerge(ByVal atRecords As DbPcsPosTillCountDenomination(), ByVal scMerge As SqlCommand, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Changes
        Dim intCreated As Integer, intUpdated As Integer, intDeleted As Integer
        Using drReader As SqlDataReader = scMerge.ExecuteReader
            Try
                While drReader.Read
                    ' Deleted rows have no source row, so their index is NULL and no object is
                    ' touched. Otherwise the #Source identity, numbered 0, 1, 2 in upload order,
                    ' is used as the position in atRecords; the third uploaded record, index 2,
                    ' gets the ID its insert generated.
                    If Not drReader.IsDBNull(2) Then atRecords(CInt(drReader(2))).DenominationID = drReader(0)
                    ' $action yields INSERT, UPDATE or DELETE; lowering the text makes the match
                    ' independent of case. Matched rows that were not modified produce no output
                    ' row, so they are counted nowhere.
                    Select Case CStr(drReader(1)).ToLowerInvariant
                        Case "insert"
                            intCreated += 1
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
        ' Total is the sum of the three counts; 2 inserts, 1 update and 0 deletes give a Total of
        ' 3.
        Return New Changes(intCreated, intUpdated, intDeleted)
    End Function

    ''' <summary>
    ''' Adds one DataTable row per record in array order, which is the order the identity column
    ''' numbers them and ProcessMerge maps back.
    ''' </summary>
    Protected Shared Sub UploadMergeRecordsToTemp(ByVal atRecords As DbPcsPosTillCountDenomination(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        Using odtData As DataTable = CreateBulkMergeTable()
            Dim odrRow As DataRow
            For Each tRecord As DbPcsPosTillCountDenomination In atRecords
                odrRow = odtData.NewRow
                tRecord.SetRowMerge(odrRow)
                odtData.Rows.Add(odrRow)
            Next
            Using obcUploader As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                obcUploader.DestinationTableName = "#Source"
                ' Mapping by name leaves out __RecordIndex__, which is not in the DataTable, so
                ' the server fills it from its identity.
                For Each odcColumn As DataColumn In odtData.Columns
                    obcUploader.ColumnMappings.Add(New SqlBulkCopyColumnMapping(odcColumn.ColumnName, odcColumn.ColumnName))
                Next
                obcUploader.WriteToServer(odtData)
            End Using
        End Using
    End Sub

    Protected Shared Sub CreateMergeSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        ' A name starting with # makes a temp table local to this connection's session; a second
        ' CREATE on the same connection before the drop fails, so bulk calls sharing a connection
        ' must not overlap. IDENTITY(0, 1) numbers the uploaded rows from 0 to match array
        ' positions.
        Dim strSQL As String = "CREATE TABLE [#Source] (" & _
            "[DenominationID] INT, " & _
            "[Name] NVARCHAR(MAX), " & _
            "[Value] DECIMAL(29,9), " & _
            "[SortIndex] INT, " & _
            "[CoinWeight] DECIMAL(29,9), " & _
            "[__RecordIndex__] BIGINT IDENTITY(0, 1), " & _
            "[__MODIFIED__] BIT NOT NULL" & _
            ")"
        Using scCreateTable As New SqlCommand(strSQL, scConnection, stTransaction)
            scCreateTable.CommandTimeout = SQLTIMEOUT
            scCreateTable.ExecuteNonQuery()
        End Using
    End Sub

    Protected Shared Sub CreateDeleteSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        ' Holds only the keys to delete, uploaded by BulkDelete.
        Dim strSQL As String = "CREATE TABLE [#Source] (" & _
            "[DenominationID] INT" & _
            ")"
        Using scCreateTable As New SqlCommand(strSQL, scConnection, stTransaction)
            scCreateTable.CommandTimeout = SQLTIMEOUT
            scCreateTable.ExecuteNonQuery()
        End Using
    End Sub

    Protected Shared Sub DropSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        ' Drops whichever #Source table exists, merge or delete form alike.
        Dim strSQL As String = "DROP TABLE [#Source]"
        Using scDropTable As New SqlCommand(strSQL, scConnection, stTransaction)
            scDropTable.CommandTimeout = SQLTIMEOUT
            scDropTable.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Column names must match #Source by name and their order must match the positions SetRowMerge
    ''' writes.
    ''' </summary>
    Protected Shared Function CreateBulkMergeTable() As DataTable
        Dim odtData As New DataTable("PosTillCountDenominations")
        odtData.Columns.Add("DenominationID", GetType(Integer))
        odtData.Columns.Add("Name", GetType(String))
        odtData.Columns.Add("Value", GetType(Decimal))
        odtData.Columns.Add("SortIndex", GetType(Integer))
        odtData.Columns.Add("CoinWeight", GetType(Decimal))
        ' Boolean maps to the BIT NOT NULL column, so each row needs a value, which SetRowMerge
        ' supplies from the dirty flag.
        odtData.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        Return odtData
    End Function

    Protected Shared Function CreateBulkDeleteTable() As DataTable
        Dim odtData As New DataTable("PosTillCountDenominations")
        odtData.Columns.Add("DenominationID", GetType(Integer))
        Return odtData
    End Function

    Protected Shared Function LoadFromScalar(ByVal scCommand As SqlCommand) As Object
        ' Returns the first column of the first row as Object, or Nothing when there are no rows.
        Return scCommand.ExecuteScalar
    End Function

    ''' <summary>
    ''' Reads only the first row; returns Nothing when the reader is empty.
    ''' </summary>
    Protected Shared Function LoadFromCommand(ByVal scCommand As SqlCommand) As DbPcsPosTillCountDenomination
        LoadFromCommand = Nothing
        Using drReader As SqlDataReader = scCommand.ExecuteReader
            Try
                If drReader.Read Then LoadFromCommand = New DbPcsPosTillCountDenomination(drReader)
            Finally
                drReader.Close()
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns an empty list when no rows match.
    ''' </summary>
    Protected Shared Function LoadFromCommandList(ByVal scCommand As SqlCommand) As List(Of DbPcsPosTillCountDenomination)
        LoadFromCommandList = New List(Of DbPcsPosTillCountDenomination)
        Using drReader As SqlDataReader = scCommand.ExecuteReader
            Try
                While drReader.Read
                    LoadFromCommandList.Add(New DbPcsPosTillCountDenomination(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using
    End Function

    Protected Shared Function CreateParam(ByVal strName As String, ByVal sdtType As SqlDbType, ByVal objValue As Object) As SqlParameter
        ' The SqlDbType is fixed here, so the value is sent with that type regardless of how it
        ' was boxed.
        Return New SqlParameter(strName, sdtType) With {
            .Value = objValue
        }
    End Function

    ''' <summary>
    ''' Each WHERE text is wrapped in parentheses and joined with AND; {"A = 1", "B = 2"} gives
    ''' WHERE (A = 1) and AND (B = 2) on two lines. The texts go into the SQL as written, so values
    ''' belong in aspParams.
    ''' </summary>
    Protected Shared Function CreateCount(ByVal astrWhere As String(), ByVal aspParams As SqlParameter(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "SELECT COUNT(*)" & vbNewLine & _
            "FROM [PosTillCountDenominations]"
        If Not (astrWhere Is Nothing) AndAlso astrWhere.Length > 0 Then
            strSQL &= vbNewLine & "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")"
        End If
        CreateCount = New SqlCommand(strSQL, scConnection, stTransaction)
        CreateCount.CommandTimeout = SQLTIMEOUT
        If Not (aspParams Is Nothing) AndAlso aspParams.Length > 0 Then
            CreateCount.Parameters.AddRange(aspParams)
        End If
    End Function

    Protected Shared Function CreateSelect(ByVal astrWhere As String(), ByVal aspParams As SqlParameter(), ByVal astrSort As String(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        ' A limit of -1 means no TOP clause.
        Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)
    End Function

    Protected Shared Function CreateSelect(ByVal astrWhere As String(), ByVal aspParams As SqlParameter(), ByVal astrSort As String(), ByVal intLimit As Integer, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String
        ' Any negative limit leaves out TOP; a limit of 5 gives SELECT TOP (5), and 0 returns no
        ' rows.
        If intLimit < 0 Then
            strSQL = "SELECT "
        Else
            strSQL = "SELECT TOP (" & intLimit & ") "
        End If
        strSQL &= "[DenominationID], [Name], [Value], [SortIndex], [CoinWeight]" & vbNewLine & _
            "FROM [PosTillCountDenominations]"
        If Not (astrWhere Is Nothing) AndAlso astrWhere.Length > 0 Then
            strSQL &= vbNewLine & "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")"
        End If
        If Not (astrSort Is Nothing) AndAlso astrSort.Length > 0 Then
            ' Sort texts are joined with commas as written, so each may carry its own ASC or DESC.
            strSQL &= vbNewLine & "ORDER BY " & String.Join(", ", astrSort)
        End If
        CreateSelect = New SqlCommand(strSQL, scConnection, stTransaction)
        CreateSelect.CommandTimeout = SQLTIMEOUT
        If Not (aspParams Is Nothing) AndAlso aspParams.Length > 0 Then
            CreateSelect.Parameters.AddRange(aspParams)
        End If
    End Function

    Protected Shared Function CreateInsert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        ' The generated key comes back through OUTPUT INTO a table variable and a final SELECT, so
        ' Save runs this with ExecuteReader and reads column 0 of the single row.
        Dim strSQL As String = "DECLARE @Output TABLE([DenominationID] INT);" & vbNewLine & _
            "INSERT INTO [PosTillCountDenominations] ([Name], [Value], [SortIndex], [CoinWeight])" & vbNewLine & _
            "OUTPUT INSERTED.[DenominationID] INTO @Output" & vbNewLine & _
            "VALUES (@Name, @Value, @SortIndex, @CoinWeight);" & vbNewLine & _
            "SELECT * FROM @Output"
        CreateInsert = New SqlCommand(strSQL, scConnection, stTransaction)
        CreateInsert.CommandTimeout = SQLTIMEOUT
        CreateInsert.Parameters.Add("@Name", SqlDbType.NVarChar)
        CreateInsert.Parameters.Add("@Value", SqlDbType.Decimal)
        CreateInsert.Parameters.Add("@SortIndex", SqlDbType.Int)
        CreateInsert.Parameters.Add("@CoinWeight", SqlDbType.Decimal)
    End Function

    Protected Shared Function CreateUpdate(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        ' Updates every data column from the parameters, whichever of them changed.
        Dim strSQL As String = "UPDATE [PosTillCountDenominations]" & vbNewLine & _
            "SET [Name] = @Name, [Value] = @Value, [SortIndex] = @SortIndex, [CoinWeight] = @CoinWeight" & vbNewLine & _
            "WHERE ([DenominationID] = @DenominationID)"
        CreateUpdate = New SqlCommand(strSQL, scConnection, stTransaction)
        CreateUpdate.CommandTimeout = SQLTIMEOUT
        CreateUpdate.Parameters.Add("@DenominationID", SqlDbType.Int)
        CreateUpdate.Parameters.Add("@Name", SqlDbType.NVarChar)
        CreateUpdate.Parameters.Add("@Value", SqlDbType.Decimal)
        CreateUpdate.Parameters.Add("@SortIndex", SqlDbType.Int)
        CreateUpdate.Parameters.Add("@CoinWeight", SqlDbType.Decimal)
    End Function

    Protected Shared Function CreateDelete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        ' Deletes by key alone; no row matching is not an error.
        Dim strSQL As String = "DELETE FROM [PosTillCountDenominations]" & vbNewLine & _
            "WHERE [DenominationID] = @DenominationID"
        CreateDelete = New SqlCommand(strSQL, scConnection, stTransaction)
        CreateDelete.CommandTimeout = SQLTIMEOUT
        CreateDelete.Parameters.Add("@DenominationID", SqlDbType.Int)
    End Function

    Protected Shared Function CreateBulkMerge(ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal astrPartitionFields As String(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        ' Builds one MERGE from #Source into the table; the three flags decide which WHEN branches
        ' appear. The ON test matches equal IDs, or rows where both IDs are NULL, so a record
        ' whose ID matches no table row is inserted when insert is on.
        Dim strSQL As String = "DECLARE @Output TABLE([DenominationID] INT, [__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbNewLine & _
            "MERGE INTO [PosTillCountDenominations] AS d" & vbNewLine & _
            "USING [#Source] AS s" & vbNewLine & _
            "ON (((d.[DenominationID] IS NOT NULL AND s.[DenominationID] IS NOT NULL AND d.[DenominationID] = s.[DenominationID]) OR (d.[DenominationID] IS NULL AND s.[DenominationID] IS NULL)))" & vbNewLine
        ' Partition fields add equality tests to the match; the bulk merges here always pass
        ' Nothing, so this and the partitioned delete branch do not run.
        If Not (astrPartitionFields Is Nothing) AndAlso astrPartitionFields.Length > 0 Then
            strSQL &= "AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField) "d." & EscapeSqlName(strField) & " = s." & EscapeSqlName(strField)).ToArray) & ")" & vbNewLine
        End If
        If blnInsert Then
            strSQL &= "WHEN NOT MATCHED BY TARGET" & vbNewLine
            strSQL &= "    THEN INSERT ([Name], [Value], [SortIndex], [CoinWeight])" & vbNewLine
            strSQL &= "    VALUES (s.[Name], s.[Value], s.[SortIndex], s.[CoinWeight])" & vbNewLine
        End If
        If blnDelete Then
            If Not (astrPartitionFields Is Nothing) AndAlso astrPartitionFields.Length > 0 Then
                ' The @ names are not added as parameters by this method, so whoever passes
                ' partition fields must add them to the returned command.
                strSQL &= "WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField) "d." & EscapeSqlName(strField) & " = @" & strField).ToArray) & ")" & vbNewLine
            Else
                ' With no partition fields this deletes every table row that no #Source row
                ' matches.
                strSQL &= "WHEN NOT MATCHED BY SOURCE" & vbNewLine
            End If
            strSQL &= "    THEN DELETE" & vbNewLine
        End If
        If blnUpdate Then
            ' Only rows whose modified flag is 1 are updated; matched rows with 0 are neither
            ' changed nor output.
            strSQL &= "WHEN MATCHED AND " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & vbNewLine
            strSQL &= "    THEN UPDATE SET d.[Name] = s.[Name], d.[Value] = s.[Value], d.[SortIndex] = s.[SortIndex], d.[CoinWeight] = s.[CoinWeight]" & vbNewLine
        End If
        ' For deletes the INSERTED ID and s.[__RecordIndex__] are NULL, which is how ProcessMerge
        ' knows to leave the objects alone.
        strSQL &= "OUTPUT INSERTED.[DenominationID], $action, s.[__RecordIndex__] INTO @Output;" & vbNewLine
        strSQL &= "SELECT * FROM @Output"
        Return New SqlCommand(strSQL, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }
    End Function

    Protected Shared Function CreateBulkDelete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        ' Joins #Source on ID with the same NULL rule as the merge and deletes only the matched
        ' table rows.
        Dim strSQL As String = "DELETE d" & vbNewLine & _
            "FROM [PosTillCountDenominations] d" & vbNewLine & _
            "INNER JOIN [#Source] s ON (((d.[DenominationID] IS NOT NULL AND s.[DenominationID] IS NOT NULL AND d.[DenominationID] = s.[DenominationID]) OR (d.[DenominationID] IS NULL AND s.[DenominationID] IS NULL)))"
        Return New SqlCommand(strSQL, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }
    End Function

    Protected Shared Function EscapeSqlName(ByVal strName As String) As String
        ' Doubling a closing bracket keeps it inside the quoted name; a]b becomes [a]]b].
        Return "[" & strName.Replace("]", "]]") & "]"
    End Function

    ''' <summary>
    ''' Counts returned by the bulk operations; the parameterless default has every field 0.
    ''' </summary>
    Public Structure Changes
        Dim Total As Integer
        Dim Inserted As Integer
        Dim Updated As Integer
        Dim Deleted As Integer

        Public Sub New(ByVal intInserted As Integer, ByVal intUpdated As Integer, ByVal intDeleted As Integer)
            Total = intInserted + intUpdated + intDeleted
            Inserted = intInserted
            Updated = intUpdated
            Deleted = intDeleted
        End Sub

    End Structure

    ''' <summary>
    ''' Finds each column's position in a reader by name once, so many rows can then be read with
    ''' the constructor that takes Ordinals.
    ''' </summary>
    Public NotInheritable Class Ordinals
        Public FieldDenominationID As Integer
        Public FieldName As Integer
        Public FieldValue As Integer
        Public FieldSortIndex As Integer
        Public FieldCoinWeight As Integer
        Public Sub New(ByVal drReader As SqlDataReader, Optional ByVal strFieldPrefix As String = Nothing)
            Dim lstFields As New List(Of String)
            For intCounter As Integer = 0 To drReader.FieldCount - 1
                ' Names are lowered here and the searched names below too, so the match ignores
                ' case; with prefix Den_ the ID is looked up as den_denominationid.
                lstFields.Add(drReader.GetName(intCounter).ToLower)
            Next
            ' IndexOf returns -1 for a missing name, which the reading constructor treats as
            ' absent; if a name occurs twice, the first position is used.
            Me.FieldDenominationID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "DenominationID").ToLower)
            Me.FieldName = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "Name").ToLower)
            Me.FieldValue = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "Value").ToLower)
            Me.FieldSortIndex = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "SortIndex").ToLower)
            Me.FieldCoinWeight = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "CoinWeight").ToLower)
        End Sub
    End Class

    ' ===== END DO NOT MODIFY SECTION =====

    ' ===== BEGIN MODIFY SECTION =====

    Public Shared Function LoadAllSorted(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As List(Of DbPcsPosTillCountDenomination)
        ' Sorted by SortIndex ascending; rows with equal SortIndex come back in no fixed order.
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, {"[SortIndex] ASC"}, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    ' ===== END MODIFY SECTION =====
    ' ===== BEGIN ASYNC SECTION =====

    Public Shared Async Function GetCountAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        ' Same count as GetCount, awaited; the command is disposed only after the await completes.
        Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return Await LoadFromScalarAsync(scCommand)
        End Using
    End Function

    Public Shared Async Function LoadAllAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of List(Of DbPcsPosTillCountDenomination))
        ' Async twin of LoadAll, returning an empty list when the table is empty.
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return Await LoadFromCommandListAsync(scCommand)
        End Using
    End Function

    Public Shared Async Function LoadByIDAsync(ByVal intDenominationID As Integer, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of DbPcsPosTillCountDenomination)
        ' Async twin of LoadByID; the result is Nothing when no row has the ID.
        Using scCommand As SqlCommand = CreateSelect({"[DenominationID] = @DenominationID"}, {CreateParam("@DenominationID", SqlDbType.Int, intDenominationID)}, Nothing, scConnection, stTransaction)
            Return Await LoadFromCommandAsync(scCommand)
        End Using
    End Function

    Public Async Function SaveAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task
        ' Same rules as Save: insert for new, update for dirty, nothing otherwise, and flags
        ' cleared only after success.
        If m_blnIsNew Then
            Using scCommand As SqlCommand = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scCommand)
                Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync
                    Try
                        If Await drReader.ReadAsync Then
                            ' Assigning through the property raises PropertyChanged, on whatever
                            ' context resumes after the await.
                            DenominationID = drReader(0)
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
                Await scCommand.ExecuteNonQueryAsync
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        End If
    End Function

    Public Async Function DeleteAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task
        ' Records never saved are skipped, as in Delete.
        If Not m_blnIsNew Then
            Using scCommand As SqlCommand = CreateDelete(scConnection, stTransaction)
                SetParamsDelete(scCommand)
                Await scCommand.ExecuteNonQueryAsync
            End Using
        End If
    End Function

    Public Shared Async Function SaveAsync(ByVal lstRecords As List(Of DbPcsPosTillCountDenomination), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
        ' Same filter as the synchronous list Save: only new or dirty records go to the merge.
        Dim llChangedRecords As New LinkedList(Of DbPcsPosTillCountDenomination)
        For Each tRecord As DbPcsPosTillCountDenomination In lstRecords
            If tRecord.m_blnIsNew OrElse tRecord.m_blnIsDirty Then
                llChangedRecords.AddLast(tRecord)
            End If
        Next
        Return Await BulkMergeAsync(llChangedRecords.ToArray, True, True, False, scConnection, stTransaction)
    End Function

    Public Shared Async Function SyncAsync(ByVal lstRecords As List(Of DbPcsPosTillCountDenomination), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
        ' Delete is on, so table rows whose IDs are absent from the list are removed, as in Sync.
        Return Await BulkMergeAsync(lstRecords.ToArray, True, True, True, scConnection, stTransaction)
    End Function

    Public Shared Async Function DeleteAsync(ByVal lstRecords As List(Of DbPcsPosTillCountDenomination), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        ' Returns the number of table rows deleted.
        Return Await BulkDeleteAsync(lstRecords.ToArray, scConnection, stTransaction)
    End Function

    Protected Shared Async Function BulkMergeAsync(ByVal atRecords As DbPcsPosTillCountDenomination(), ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Changes)
        ' Follows BulkMerge step by step: create #Source, upload, merge, drop, then clear flags.
        Dim oException As Exception = Nothing
        Dim tChanges As Changes
        Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)
        Try
            Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)
            Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                tChanges = Await ProcessMergeAsync(atRecords, scMerge, scConnection, stTransaction)
            End Using
        Catch oEx As Exception
            oException = oEx
        Finally
            ' The drop runs synchronously here, under the same transaction rule as BulkMerge.
            If oException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try
        If Not oException Is Nothing Then Throw oException
        For Each tRecord As DbPcsPosTillCountDenomination In atRecords
            tRecord.m_blnIsNew = False
            tRecord.m_blnIsDirty = False
        Next
        ' Reached only without an exception, so tChanges holds ProcessMergeAsync's result.
        Return tChanges
    End Function

    Protected Shared Async Function BulkDeleteAsync(ByVal atRecords As DbPcsPosTillCountDenomination(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Integer)
        Dim oException As Exception = Nothing
        ' Creation sits outside the Try, so a failure here leaves nothing to drop.
        Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)
        Try
            Using odtData As DataTable = CreateBulkDeleteTable()
                Dim odrRow As DataRow
                For Each tRecord As DbPcsPosTillCountDenomination In atRecords
                    odrRow = odtData.NewRow
                    tRecord.SetRowDelete(odrRow)
                    odtData.Rows.Add(odrRow)
                Next
                Using obcUploader As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    obcUploader.DestinationTableName = "#Source"
                    For Each odcColumn As DataColumn In odtData.Columns
                        obcUploader.ColumnMappings.Add(New SqlBulkCopyColumnMapping(odcColumn.ColumnName, odcColumn.ColumnName))
                    Next
                    ' The upload is awaited before the delete so #Source holds every key when the
                    ' join runs.
                    Await obcUploader.WriteToServerAsync(odtData)
                End Using
            End Using
            Using scDelete As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                ' Returns the deleted row count; on failure the code after Finally throws the held
                ' exception.
                Return Await scDelete.ExecuteNonQueryAsync
            End Using
        Catch oEx As Exception
            oException = oEx
        Finally
            If oException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try
        If Not oException Is Nothing Then Throw oException
    End Function

    ''' <summary>
    ''' Same output handling as ProcessMerge: IDs go back to records by source index, and counts are
    ''' kept per action.
    ''' </summary>
    Protected Shared Async Function ProcessMergeAsync(ByVal atRecords As DbPcsPosTillCountDenomination(), ByVal scMerge As SqlCommand, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Changes)
        Dim intCreated As Integer, intUpdated As Integer, intDeleted As Integer
        Using drReader As SqlDataReader = Await scMerge.ExecuteReaderAsync
            Try
                While Await drReader.ReadAsync
                    ' A NULL index marks a deleted row, which has no matching object.
                    If Not drReader.IsDBNull(2) Then atRecords(CInt(drReader(2))).DenominationID = drReader(0)
                    Select Case CStr(drReader(1)).ToLowerInvariant
                        Case "insert"
                            intCreated += 1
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
        Return New Changes(intCreated, intUpdated, intDeleted)
    End Function

    Protected Shared Async Function UploadMergeRecordsToTempAsync(ByVal atRecords As DbPcsPosTillCountDenomination(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        ' Rows are added in array order so the identity values match positions in atRecords.
        Using odtData As DataTable = CreateBulkMergeTable()
            Dim odrRow As DataRow
            For Each tRecord As DbPcsPosTillCountDenomination In atRecords
                odrRow = odtData.NewRow
                tRecord.SetRowMerge(odrRow)
                odtData.Rows.Add(odrRow)
            Next
            Using obcUploader As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                obcUploader.DestinationTableName = "#Source"
                For Each odcColumn As DataColumn In odtData.Columns
                    obcUploader.ColumnMappings.Add(New SqlBulkCopyColumnMapping(odcColumn.ColumnName, odcColumn.ColumnName))
                Next
                ' Mapping by name leaves the identity column to the server, as in the synchronous
                ' upload.
                Await obcUploader.WriteToServerAsync(odtData)
            End Using
        End Using
    End Function

    Protected Shared Async Function CreateMergeSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        ' Same schema as the synchronous version, so both paths share ProcessMerge's reliance on
        ' an identity starting at 0.
        Dim strSQL As String = "CREATE TABLE [#Source] (" & _
            "[DenominationID] INT, " & _
            "[Name] NVARCHAR(MAX), " & _
            "[Value] DECIMAL(29,9), " & _
            "[SortIndex] INT, " & _
            "[CoinWeight] DECIMAL(29,9), " & _
            "[__RecordIndex__] BIGINT IDENTITY(0, 1), " & _
            "[__MODIFIED__] BIT NOT NULL" & _
            ")"
        Using scCreateTable As New SqlCommand(strSQL, scConnection, stTransaction)
            scCreateTable.CommandTimeout = SQLTIMEOUT
            Await scCreateTable.ExecuteNonQueryAsync
        End Using
    End Function

    Protected Shared Async Function CreateDeleteSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        ' Holds only the keys for BulkDeleteAsync, under the same #Source name.
        Dim strSQL As String = "CREATE TABLE [#Source] (" & _
            "[DenominationID] INT" & _
            ")"
        Using scCreateTable As New SqlCommand(strSQL, scConnection, stTransaction)
            scCreateTable.CommandTimeout = SQLTIMEOUT
            Await scCreateTable.ExecuteNonQueryAsync
        End Using
    End Function

    Protected Shared Async Function DropSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        ' Async form of the drop for the shared #Source name.
        Dim strSQL As String = "DROP TABLE [#Source]"
        Using scDropTable As New SqlCommand(strSQL, scConnection, stTransaction)
            scDropTable.CommandTimeout = SQLTIMEOUT
            Await scDropTable.ExecuteNonQueryAsync
        End Using
    End Function

    Protected Shared Async Function LoadFromScalarAsync(ByVal scCommand As SqlCommand) As Task(Of Object)
        ' Returns the first column of the first row as Object, converted to Integer by
        ' GetCountAsync.
        Return Await scCommand.ExecuteScalarAsync
    End Function

    Protected Shared Async Function LoadFromCommandAsync(ByVal scCommand As SqlCommand) As Task(Of DbPcsPosTillCountDenomination)
        ' Stays Nothing when the reader returns no rows.
        Dim tRecord As DbPcsPosTillCountDenomination = Nothing
        Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync
            Try
                If Await drReader.ReadAsync Then tRecord = New DbPcsPosTillCountDenomination(drReader)
            Finally
                drReader.Close()
            End Try
        End Using
        Return tRecord
    End Function

    Protected Shared Async Function LoadFromCommandListAsync(ByVal scCommand As SqlCommand) As Task(Of List(Of DbPcsPosTillCountDenomination))
        ' Returned empty when no rows match.
        Dim lstRecords As New List(Of DbPcsPosTillCountDenomination)
        Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync
            Try
                While Await drReader.ReadAsync
                    lstRecords.Add(New DbPcsPosTillCountDenomination(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using
        Return lstRecords
    End Function

    ' ===== END ASYNC SECTION =====

End Class
