' Maps rows of the [PosProductOptions] SQL Server table to objects that record whether they are
' new or changed, and writes them back one at a time or in bulk. The single-record paths build
' parameterised INSERT, UPDATE or DELETE commands and fill the parameters by index from the
' private fields. The bulk paths create a #Source temp table on the caller's connection, stream
' rows into it with SqlBulkCopy, run a MERGE or a joined DELETE against it, and then drop it.
' Because #Source lives in the connection's session, the create, upload, execute and drop steps
' must share one open connection and the same transaction. The m_blnIsNew and m_blnIsDirty flags
' choose what Save does and which records the bulk Save uploads, and each synchronous member has
' an Async twin that follows the same steps.
Imports System.ComponentModel
Imports System.Data.SqlClient

Public Class DbPcsPosProductOption
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' CommandTimeout is in seconds, so 30 allows 30 seconds per command.
    ''' SqlBulkCopy has its own BulkCopyTimeout, which is not set here, so its 30-second default
    ''' applies to uploads.
    ''' </summary>
    Public Const SQLTIMEOUT As Integer = 30

    ''' <summary>
    ''' Raised by the property setters only when the assigned value differs from the stored one.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Name of the extra bit column in every merge row. The MERGE updates a matched row only when
    ''' this column is 1, so the name must stay identical in CreateBulkMergeTable, the #Source
    ''' CREATE TABLE text and CreateBulkMerge.
    ''' </summary>
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

    ''' <summary>
    ''' Primary key. The public parameterless constructor fills it with Guid.NewGuid, so a record
    ''' has its key before it is first inserted.
    ''' </summary>
    Private m_gPosProductOptionID As Guid
    Private m_strProductCode As String
    Private m_intPosProductOptionOrder As Integer
    Private m_strPosProductOptionTitle As String
    Private m_strDefaultProductCode As String

    ''' <summary>
    ''' Set only by the parameterless constructor. It makes Save insert instead of update and makes
    ''' Delete skip the database. The reader constructors leave it False.
    ''' </summary>
    Private m_blnIsNew As Boolean
    ''' <summary>
    ''' Set by every setter except the one for PosProductOptionID. It makes Save issue an UPDATE and
    ''' is copied into the __MODIFIED__ column of merge rows.
    ''' </summary>
    Private m_blnIsDirty As Boolean

    ''' <summary>
    ''' Lists the same columns, in the same order, as CreateSelect emits, which is also the order
    ''' the positional reader constructor reads.
    ''' </summary>
    Public Shared ReadOnly EscapedSelectFields As String() = {"[PosProductOptionID]", "[ProductCode]", "[PosProductOptionOrder]", "[PosProductOptionTitle]", "[DefaultProductCode]"}

    Public Property PosProductOptionID As Guid
        Get
            Return Me.m_gPosProductOptionID
        End Get
        Set(value As Guid)
            ' Object.Equals compares the boxed Guids by value, so assigning the same key raises no
            ' event. This setter does not set m_blnIsDirty, so changing only the key of an
            ' existing record does not cause Save to send an UPDATE.
            If Not Object.Equals(Me.m_gPosProductOptionID, value) Then
                Me.m_gPosProductOptionID = value

                Me.RaisePropertyChanged("PosProductOptionID")
            End If
        End Set
    End Property

    Public Property ProductCode As String
        Get
            Return Me.m_strProductCode
        End Get
        Set(value As String)
            ' Object.Equals accepts Nothing on either side, so assigning Nothing over Nothing is a
            ' no-op. Any real change marks the record dirty.
            If Not Object.Equals(Me.m_strProductCode, value) Then
                Me.m_strProductCode = value

                Me.m_blnIsDirty = True
                Me.RaisePropertyChanged("ProductCode")
            End If
        End Set
    End Property

    Public Property PosProductOptionOrder As Integer
        Get
            Return Me.m_intPosProductOptionOrder
        End Get
        Set(value As Integer)
            ' Both Integers are boxed and compared by value. Assigning the current number neither
            ' dirties the record nor raises the event.
            If Not Object.Equals(Me.m_intPosProductOptionOrder, value) Then
                Me.m_intPosProductOptionOrder = value

                Me.m_blnIsDirty = True
                Me.RaisePropertyChanged("PosProductOptionOrder")
            End If
        End Set
    End Property

    Public Property PosProductOptionTitle As String
        Get
            Return Me.m_strPosProductOptionTitle
        End Get
        Set(value As String)
            If Not Object.Equals(Me.m_strPosProductOptionTitle, value) Then
                Me.m_strPosProductOptionTitle = value

                Me.m_blnIsDirty = True
                Me.RaisePropertyChanged("PosProductOptionTitle")
            End If
        End Set
    End Property

    Public Property DefaultProductCode As String
        Get
            Return Me.m_strDefaultProductCode
        End Get
        Set(value As String)
            If Not Object.Equals(Me.m_strDefaultProductCode, value) Then
                Me.m_strDefaultProductCode = value

                Me.m_blnIsDirty = True
                Me.RaisePropertyChanged("DefaultProductCode")
            End If
        End Set
    End Property

    ''' <summary>
    ''' A fresh key plus the new flag means the first Save inserts the record, and a bulk merge
    ''' finds no matching key and inserts it.
    ''' </summary>
    Public Sub New()
        Me.m_gPosProductOptionID = Guid.NewGuid
        Me.m_blnIsNew = True
    End Sub

    ''' <summary>
    ''' Reads columns 0 to 4 by position, so the reader must return them in CreateSelect's order. A
    ''' DBNull in columns 0 to 3 makes the cast or conversion throw. Only DefaultProductCode maps
    ''' DBNull to Nothing. Both flags stay False, so the record counts as existing and clean.
    ''' </summary>
    Protected Sub New(ByVal drReader As SqlDataReader)
        Me.m_gPosProductOptionID = DirectCast(drReader(0), Guid)
        Me.m_strProductCode = CStr(drReader(1))
        Me.m_intPosProductOptionOrder = CInt(drReader(2))
        Me.m_strPosProductOptionTitle = CStr(drReader(3))
        Me.m_strDefaultProductCode = CStr(If(drReader.IsDBNull(4), Nothing, drReader(4)))
    End Sub

    ''' <summary>
    ''' Reads columns at the looked-up ordinals. A field whose ordinal is -1 keeps its default of
    ''' Guid.Empty, Nothing or 0. Example: a reader with columns ProductCode and
    ''' PosProductOptionTitle yields ordinals -1, 0, -1, 1, -1, so only those two fields are filled.
    ''' </summary>
    Public Sub New(ByVal drReader As SqlDataReader, ByVal oOrdinals As DbPcsPosProductOption.Ordinals)
        If oOrdinals.FieldPosProductOptionID > -1 Then
            Me.m_gPosProductOptionID = DirectCast(drReader(oOrdinals.FieldPosProductOptionID), Guid)
        End If
        If oOrdinals.FieldProductCode > -1 Then
            Me.m_strProductCode = CStr(drReader(oOrdinals.FieldProductCode))
        End If
        If oOrdinals.FieldPosProductOptionOrder > -1 Then
            Me.m_intPosProductOptionOrder = CInt(drReader(oOrdinals.FieldPosProductOptionOrder))
        End If
        If oOrdinals.FieldPosProductOptionTitle > -1 Then
            Me.m_strPosProductOptionTitle = CStr(drReader(oOrdinals.FieldPosProductOptionTitle))
        End If
        If oOrdinals.FieldDefaultProductCode > -1 Then
            Me.m_strDefaultProductCode = CStr(If(drReader.IsDBNull(oOrdinals.FieldDefaultProductCode), Nothing, drReader(oOrdinals.FieldDefaultProductCode)))
        End If
    End Sub

    Protected Sub RaisePropertyChanged(ByVal strPropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))
    End Sub

    ''' <summary>
    ''' Fills the parameters by index, in the order CreateInsert adds them. A Nothing
    ''' DefaultProductCode becomes DBNull.Value so SQL receives NULL. The DirectCast to Object gives
    ''' both If branches a common type.
    ''' </summary>
    Protected Sub SetParamsInsert(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = Me.m_gPosProductOptionID
        scCommand.Parameters(1).Value = Me.m_strProductCode
        scCommand.Parameters(2).Value = Me.m_intPosProductOptionOrder
        scCommand.Parameters(3).Value = Me.m_strPosProductOptionTitle
        scCommand.Parameters(4).Value = If(Me.m_strDefaultProductCode Is Nothing, DBNull.Value, DirectCast(Me.m_strDefaultProductCode, Object))
    End Sub

    ''' <summary>
    ''' Index 0 is the key used in the UPDATE's WHERE clause. The indexes must match the order in
    ''' which CreateUpdate adds the parameters; where the names appear in the SQL text does not
    ''' matter, because binding is by name.
    ''' </summary>
    Protected Sub SetParamsUpdate(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = Me.m_gPosProductOptionID
        scCommand.Parameters(1).Value = Me.m_strProductCode
        scCommand.Parameters(2).Value = Me.m_intPosProductOptionOrder
        scCommand.Parameters(3).Value = Me.m_strPosProductOptionTitle
        scCommand.Parameters(4).Value = If(Me.m_strDefaultProductCode Is Nothing, DBNull.Value, DirectCast(Me.m_strDefaultProductCode, Object))
    End Sub

    ''' <summary>
    ''' Only the key is needed, and it is parameter 0 as added by CreateDelete.
    ''' </summary>
    Protected Sub SetParamsDelete(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = Me.m_gPosProductOptionID
    End Sub

    ''' <summary>
    ''' Writes columns 0 to 5 in the order CreateBulkMergeTable defines them, with column 5 holding
    ''' the dirty flag. An unchanged record sent by Sync therefore has 0 there: MERGE still sees its
    ''' key in the source, so the row is not deleted, but it is not updated either.
    ''' </summary>
    Protected Sub SetRowMerge(ByVal drRow As DataRow)
        drRow(0) = Me.m_gPosProductOptionID
        drRow(1) = Me.m_strProductCode
        drRow(2) = Me.m_intPosProductOptionOrder
        drRow(3) = Me.m_strPosProductOptionTitle
        drRow(4) = If(Me.m_strDefaultProductCode Is Nothing, DBNull.Value, DirectCast(Me.m_strDefaultProductCode, Object))
        drRow(5) = Me.m_blnIsDirty
    End Sub

    ''' <summary>
    ''' Writes only the key, into the single column of CreateBulkDeleteTable.
    ''' </summary>
    Protected Sub SetRowDelete(ByVal drRow As DataRow)
        drRow(0) = Me.m_gPosProductOptionID
    End Sub

    ''' <summary>
    ''' Builds an unfiltered SELECT COUNT(*). ExecuteScalar returns the single value, and CInt
    ''' converts it.
    ''' </summary>
    Public Shared Function GetCount(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Integer
        Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return CInt(LoadFromScalar(scCommand))
        End Using
    End Function

    ''' <summary>
    ''' Passes no WHERE and no ORDER BY. The list is empty when the table is empty, and the rows
    ''' come in whatever order the server returns them.
    ''' </summary>
    Public Shared Function LoadAll(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As List(Of DbPcsPosProductOption)
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Filters on a single parameterised key. The result is Nothing when no row matches; otherwise
    ''' it is built from the first row read.
    ''' </summary>
    Public Shared Function LoadByID(ByVal gPosProductOptionID As Guid, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As DbPcsPosProductOption
        Using scCommand As SqlCommand = CreateSelect({"[PosProductOptionID] = @PosProductOptionID"}, {CreateParam("@PosProductOptionID", SqlDbType.UniqueIdentifier, gPosProductOptionID)}, Nothing, scConnection, stTransaction)
            Return LoadFromCommand(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Inserts a new record, updates a dirty one, and otherwise does nothing. The flags are reset
    ''' only after ExecuteNonQuery returns, so if the command throws, the record keeps its state and
    ''' a later Save repeats the same statement. The UPDATE's affected-row count is not checked.
    ''' </summary>
    Public Sub Save(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)
        If (Me.m_blnIsNew) Then
            Using scCommand As SqlCommand = CreateInsert(scConnection, stTransaction)
                Me.SetParamsInsert(scCommand)
                scCommand.ExecuteNonQuery()

                Me.m_blnIsNew = False
                Me.m_blnIsDirty = False
            End Using
        ElseIf (Me.m_blnIsDirty) Then
            Using scCommand As SqlCommand = CreateUpdate(scConnection, stTransaction)
                Me.SetParamsUpdate(scCommand)
                scCommand.ExecuteNonQuery()

                Me.m_blnIsNew = False
                Me.m_blnIsDirty = False
            End Using
        End If
    End Sub

    ''' <summary>
    ''' A record that was never saved has no row, so nothing is sent. The flags are not changed
    ''' after the delete.
    ''' </summary>
    Public Sub Delete(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)
        If (Not Me.m_blnIsNew) Then
            Using scCommand As SqlCommand = CreateDelete(scConnection, stTransaction)
                Me.SetParamsDelete(scCommand)
                scCommand.ExecuteNonQuery()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Uploads only new or dirty records and merges with insert and update enabled but delete
    ''' disabled, so table rows missing from the list stay untouched. Example: 10 records of which 3
    ''' are new and 2 dirty upload 5 rows. An empty or all-clean list still creates and drops
    ''' #Source and returns zeros.
    ''' </summary>
    Public Shared Function Save(ByVal lstRecords As List(Of DbPcsPosProductOption), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Changes
        Dim lstDirty As New LinkedList(Of DbPcsPosProductOption)
        For Each Item In lstRecords
            If Item.m_blnIsNew OrElse Item.m_blnIsDirty Then lstDirty.AddLast(Item)
        Next
        Return BulkMerge(lstDirty.ToArray, True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Uploads every record and enables delete, so after the MERGE the table holds exactly the
    ''' listed keys. Example: the table has A, B and C, and the list has B (dirty) and D (new); the
    ''' result is Inserted 1, Updated 1, Deleted 2, Total 4. An empty list deletes every row.
    ''' </summary>
    Public Shared Function Sync(ByVal lstRecords As List(Of DbPcsPosProductOption), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Changes
        Return BulkMerge(lstRecords.ToArray, True, True, True, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Returns the number of table rows removed. This can be fewer than the list size when some
    ''' keys have no row.
    ''' </summary>
    Public Shared Function Delete(ByVal lstRecords As List(Of DbPcsPosProductOption), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Integer
        Return BulkDelete(lstRecords.ToArray, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Creates #Source before the Try, so a failed creation propagates without attempting a drop.
    ''' Any later exception is held in oException and rethrown only after the Finally has had the
    ''' chance to drop the temp table.
    ''' </summary>
    Protected Shared Function BulkMerge(ByVal atRecords As DbPcsPosProductOption(), ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Changes
        Dim oRet As Changes
        Dim oException As Exception = Nothing

        ' #Source is scoped to the session. Running a second bulk call on the same connection
        ' while one still exists fails because of the name clash, which the drop in Finally
        ' prevents after a successful run.
        CreateMergeSourceTempTable(scConnection, stTransaction)
        Try

            'Upload records to temp table
            UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)

            'Create merge command that will join temp table, insert/update/delete all rows as needed
            Using scCommand As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)

                'Execute merge command and process results
                oRet = ProcessMerge(atRecords, scCommand, scConnection, stTransaction)

            End Using

        Catch ex As Exception
            oException = ex
        Finally
            'In avent error occured, drop temp table in case connection is not closed
            If oException Is Nothing OrElse stTransaction Is Nothing Then
                ' Drops #Source after success, or after a failure when no transaction was
                ' supplied. After a failure inside a transaction the table is left in place; a
                ' rollback of that transaction also undoes the CREATE, because it ran inside it.
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try
        ' On failure the flags are left untouched, so retrying re-uploads the same records.
        If oException IsNot Nothing Then Throw oException

        'Mark all records as not new/dirty
        For Each Item In atRecords
            ' Clears both flags on every uploaded record, including unchanged records sent by
            ' Sync, and only after the MERGE has succeeded.
            Item.m_blnIsNew = False
            Item.m_blnIsDirty = False
        Next
        Return oRet
    End Function

    ''' <summary>
    ''' Follows the same create, upload, execute and drop pattern as BulkMerge, but #Source holds
    ''' only keys. Duplicate keys in the list give duplicate #Source rows, but the joined DELETE
    ''' removes and counts each table row once.
    ''' </summary>
    Protected Shared Function BulkDelete(ByVal atRecords As DbPcsPosProductOption(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Integer
        Dim intRet As Integer
        Dim oException As Exception = Nothing

        CreateDeleteSourceTempTable(scConnection, stTransaction)
        Try

            ' The inner Try disposes this DataTable even when the bulk copy throws, before the
            ' outer Catch records the error.
            Dim tblData As DataTable = CreateBulkDeleteTable()
            Try
                'Fill temp table with record IDs
                For Each Item In atRecords
                    Dim drNew As DataRow = tblData.NewRow
                    Item.SetRowDelete(drNew)
                    tblData.Rows.Add(drNew)
                Next
                ' The copy is built on scConnection and stTransaction, so it reaches the
                ' session-scoped #Source created earlier and takes part in the caller's
                ' transaction.
                Using scBulk As New Data.SqlClient.SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    scBulk.DestinationTableName = "#Source"
                    For Each Col As DataColumn In tblData.Columns
                        ' Maps each DataTable column to the #Source column of the same name, so
                        ' column order in the DataTable does not matter.
                        scBulk.ColumnMappings.Add(New SqlBulkCopyColumnMapping(Col.ColumnName, Col.ColumnName))
                    Next
                    scBulk.WriteToServer(tblData)
                End Using

            Finally
                If tblData IsNot Nothing Then tblData.Dispose()
            End Try

            'Execute delete command to remove all base table records existing in temp table
            Using scCommand As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                ' ExecuteNonQuery returns the number of table rows removed by the join.
                intRet = scCommand.ExecuteNonQuery()

            End Using

        Catch ex As Exception
            oException = ex
        Finally
            'In avent error occured, drop temp table in case connection is not closed
            If oException Is Nothing OrElse stTransaction Is Nothing Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try
        If oException IsNot Nothing Then Throw oException
        Return intRet
    End Function

    Protected Shared Function ProcessMerge(ByVal atRecords As DbPcsPosProductOption(), ByVal scMerge As SqlCommand, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Changes
        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer
        Using drMerge As SqlDataReader = scMerge.ExecuteReader
            Try
                While drMerge.Read
                    'Process merge result action
                    Select Case CStr(drMerge(0)).ToLowerInvariant
                        Case "insert"
                            intInserted += 1

                        Case "update"
                            intUpdated += 1

                        Case "delete"
                            intDeleted += 1
                    End Select

                End While
            Finally
                drMerge.Close()
            End Try
        End Using
        Return New Changes(intInserted, intUpdated, intDeleted)
    End Function

    ''' <summary>
    ''' Adds one DataRow per record via SetRowMerge, then bulk-copies the whole table into #Source.
    ''' </summary>
    Protected Shared Sub UploadMergeRecordsToTemp(ByVal atRecords As DbPcsPosProductOption(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        Using tblData As DataTable = CreateBulkMergeTable()

            'Fill temp table with records
            For Each Item In atRecords
                Dim drNew As DataRow = tblData.NewRow
                Item.SetRowMerge(drNew)
                tblData.Rows.Add(drNew)
            Next
            Using scBulk As New Data.SqlClient.SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                scBulk.DestinationTableName = "#Source"
                For Each Col As DataColumn In tblData.Columns
                    ' The DataTable has no __RecordIndex__ column, so name mapping leaves it out
                    ' and the identity defined on #Source fills it on the server.
                    scBulk.ColumnMappings.Add(New SqlBulkCopyColumnMapping(Col.ColumnName, Col.ColumnName))
                Next
                scBulk.WriteToServer(tblData)
            End Using

        End Using
    End Sub

    Protected Shared Sub CreateMergeSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        Dim strSql As String = "CREATE TABLE [#Source] ([PosProductOptionID] UNIQUEIDENTIFIER, [ProductCode] VARCHAR(MAX), [PosProductOptionOrder] INT, [PosProductOptionTitle] NVARCHAR(MAX), [DefaultProductCode] VARCHAR(MAX), [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
        Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = DbPcsPosProductOption.SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Holds only the key column, which is all the joined DELETE compares.
    ''' </summary>
    Protected Shared Sub CreateDeleteSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        Dim strSql As String = "CREATE TABLE [#Source] ([PosProductOptionID] UNIQUEIDENTIFIER)"
        Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = DbPcsPosProductOption.SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Drops whichever variant of #Source exists on this connection. It throws if none exists.
    ''' </summary>
    Protected Shared Sub DropSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        Dim strSql As String = "DROP TABLE [#Source]"
        Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = DbPcsPosProductOption.SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Column names must equal the #Source columns because the bulk copy maps by name, and the
    ''' column order must match indexes 0 to 5 in SetRowMerge. The DataTable's own name is not used
    ''' as a destination.
    ''' </summary>
    Protected Shared Function CreateBulkMergeTable() As DataTable
        Dim tblNew As New DataTable("PosProductOptions")
        With tblNew.Columns
            .Add("PosProductOptionID", GetType(Guid))
            .Add("ProductCode", GetType(String))
            .Add("PosProductOptionOrder", GetType(Integer))
            .Add("PosProductOptionTitle", GetType(String))
            .Add("DefaultProductCode", GetType(String))
            .Add(DbPcsPosProductOption.BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        End With
        Return tblNew
    End Function

    ''' <summary>
    ''' One key column, matching index 0 in SetRowDelete and the delete variant of #Source.
    ''' </summary>
    Protected Shared Function CreateBulkDeleteTable() As DataTable
        Dim tblNew As New DataTable("PosProductOptions")
        With tblNew.Columns
            .Add("PosProductOptionID", GetType(Guid))
        End With
        Return tblNew
    End Function

    ''' <summary>
    ''' ExecuteScalar returns the first column of the first row, and callers convert it.
    ''' </summary>
    Protected Shared Function LoadFromScalar(ByVal scCommand As SqlCommand) As Object
        Return scCommand.ExecuteScalar
    End Function

    ''' <summary>
    ''' Reads at most one row through the positional constructor and returns Nothing when the result
    ''' is empty.
    ''' </summary>
    Protected Shared Function LoadFromCommand(ByVal scCommand As SqlCommand) As DbPcsPosProductOption
        Dim oRet As DbPcsPosProductOption = Nothing
        Using drReader As SqlDataReader = scCommand.ExecuteReader
            Try

                If drReader.Read Then
                    oRet = New DbPcsPosProductOption(drReader)
                End If

            Finally
                drReader.Close()
            End Try
        End Using
        Return oRet
    End Function

    ''' <summary>
    ''' Builds one record per row with the positional constructor, so the command must select
    ''' columns in CreateSelect's order.
    ''' </summary>
    Protected Shared Function LoadFromCommandList(ByVal scCommand As SqlCommand) As List(Of DbPcsPosProductOption)
        Dim lstRecords As New List(Of DbPcsPosProductOption)
        Using drReader As SqlDataReader = scCommand.ExecuteReader
            Try
                While drReader.Read
                    lstRecords.Add(New DbPcsPosProductOption(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using
        Return lstRecords
    End Function

    ''' <summary>
    ''' Sets the SQL type explicitly instead of letting it be inferred from objValue.
    ''' </summary>
    Protected Shared Function CreateParam(ByVal strName As String, ByVal sdtType As SqlDbType, ByVal objValue As Object) As SqlParameter
        Return New SqlParameter(strName, sdtType) With {.Value = objValue}
    End Function

    ''' <summary>
    ''' Wraps each WHERE fragment in parentheses and joins the fragments with AND, so an OR inside
    ''' one fragment stays local. Example: {"a = 1", "b = 2 OR c = 3"} gives WHERE (a = 1) AND (b =
    ''' 2 OR c = 3). Fragments are inserted as SQL text, and values are meant to arrive through
    ''' aspParams.
    ''' </summary>
    Protected Shared Function CreateCount(ByVal astrWhere() As String, ByVal aspParams() As SqlParameter, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strSql As String = "SELECT COUNT(*)" & vbNewLine &
                               "FROM [PosProductOptions]"
        If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then
            strSql &= vbNewLine & "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")"
        End If
        Dim scCommand As New SqlCommand(strSql, scConnection, stTransaction)
        scCommand.CommandTimeout = DbPcsPosProductOption.SQLTIMEOUT
        If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then
            scCommand.Parameters.AddRange(aspParams)
        End If
        Return scCommand
    End Function

    Protected Shared Function CreateSelect(ByVal astrWhere() As String, ByVal aspParams() As SqlParameter, ByVal astrSort() As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' A negative intLimit means no TOP clause, while 0 or more adds TOP (n), so 0 returns no rows.
    ''' Example: 5 gives "SELECT TOP (5) [PosProductOptionID], …". Sort fragments are joined with
    ''' commas after ORDER BY. The column list fixes the positions that the positional constructor
    ''' reads.
    ''' </summary>
    Protected Shared Function CreateSelect(ByVal astrWhere() As String, ByVal aspParams() As SqlParameter, ByVal astrSort() As String, ByVal intLimit As Integer, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strSql As String
        If intLimit < 0 Then
            strSql = "SELECT "
        Else
            strSql = "SELECT TOP (" & intLimit & ") "
        End If
        strSql &= "[PosProductOptionID], [ProductCode], [PosProductOptionOrder], [PosProductOptionTitle], [DefaultProductCode]" & vbNewLine &
                  "FROM [PosProductOptions]"
        If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then
            strSql &= vbNewLine & "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")"
        End If
        If astrSort IsNot Nothing AndAlso astrSort.Length > 0 Then
            strSql &= vbNewLine & "ORDER BY " & String.Join(", ", astrSort)
        End If
        Dim scCommand As New SqlCommand(strSql, scConnection, stTransaction)
        scCommand.CommandTimeout = DbPcsPosProductOption.SQLTIMEOUT
        If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then
            scCommand.Parameters.AddRange(aspParams)
        End If
        Return scCommand
    End Function

    ''' <summary>
    ''' Parameters are added in the index order that SetParamsInsert fills. No size is given for the
    ''' VarChar and NVarChar parameters, so the provider derives it from each value.
    ''' </summary>
    Protected Shared Function CreateInsert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strSql As String = "INSERT INTO [PosProductOptions] ([PosProductOptionID], [ProductCode], [PosProductOptionOrder], [PosProductOptionTitle], [DefaultProductCode])" & vbNewLine &
                               "VALUES (@PosProductOptionID, @ProductCode, @PosProductOptionOrder, @PosProductOptionTitle, @DefaultProductCode)"
        Dim scCommand As New SqlCommand(strSql, scConnection, stTransaction) With {.CommandTimeout = DbPcsPosProductOption.SQLTIMEOUT}
        scCommand.Parameters.Add("@PosProductOptionID", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@ProductCode", SqlDbType.VarChar)
        scCommand.Parameters.Add("@PosProductOptionOrder", SqlDbType.Int)
        scCommand.Parameters.Add("@PosProductOptionTitle", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@DefaultProductCode", SqlDbType.VarChar)
        Return scCommand
    End Function

    ''' <summary>
    ''' The key appears only in WHERE, so an update cannot change a record's key. Parameter 0 must
    ''' stay the key to match SetParamsUpdate.
    ''' </summary>
    Protected Shared Function CreateUpdate(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strSql As String = "UPDATE [PosProductOptions]" & vbNewLine &
                               "SET [ProductCode] = @ProductCode, [PosProductOptionOrder] = @PosProductOptionOrder, [PosProductOptionTitle] = @PosProductOptionTitle, [DefaultProductCode] = @DefaultProductCode" & vbNewLine &
                               "WHERE ([PosProductOptionID] = @PosProductOptionID)"
        Dim scCommand As New SqlCommand(strSql, scConnection, stTransaction) With {.CommandTimeout = DbPcsPosProductOption.SQLTIMEOUT}
        scCommand.Parameters.Add("@PosProductOptionID", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@ProductCode", SqlDbType.VarChar)
        scCommand.Parameters.Add("@PosProductOptionOrder", SqlDbType.Int)
        scCommand.Parameters.Add("@PosProductOptionTitle", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@DefaultProductCode", SqlDbType.VarChar)
        Return scCommand
    End Function

    ''' <summary>
    ''' Creates only the key parameter, which SetParamsDelete fills as index 0.
    ''' </summary>
    Protected Shared Function CreateDelete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strSql As String = "DELETE FROM [PosProductOptions]" & vbNewLine &
                               "WHERE [PosProductOptionID] = @PosProductOptionID"
        Dim scCommand As New SqlCommand(strSql, scConnection, stTransaction) With {.CommandTimeout = DbPcsPosProductOption.SQLTIMEOUT}
        scCommand.Parameters.Add("@PosProductOptionID", SqlDbType.UniqueIdentifier)
        Return scCommand
    End Function

    ''' <summary>
    ''' Bulk merge records within [#Source] table into base [PosProductOptions]
    ''' </summary>
    ''' <param name="blnInsert">Whether to allow records to be inserted</param>
    ''' <param name="blnUpdate">Whether to allow records to be updated</param>
    ''' <param name="blnDelete">Whether to allow records to be deleted</param>
    ''' <param name="astrPartitionFields">Optional list of partition fields to be used in delete</param>
    Protected Shared Function CreateBulkMerge(ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal astrPartitionFields() As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        ' The ON clause treats keys as equal when both values match or both are NULL, so a
        ' NULL-keyed source row matches NULL-keyed table rows. @Output collects $action and the
        ' source __RecordIndex__. For DELETE actions no source row exists, so that index is NULL.
        Dim strSql As String = "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbNewLine &
                               "MERGE INTO [PosProductOptions] AS d" & vbNewLine &
                               "USING [#Source] AS s" & vbNewLine &
                               "ON (((d.[PosProductOptionID] IS NOT NULL AND s.[PosProductOptionID] IS NOT NULL AND d.[PosProductOptionID] = s.[PosProductOptionID]) OR (d.[PosProductOptionID] IS NULL AND s.[PosProductOptionID] IS NULL)))" & vbNewLine
        If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
            ' Extra equality conditions on each partition column are added to ON. BulkMerge and
            ' BulkMergeAsync both pass Nothing, so neither this branch nor the partitioned delete
            ' is taken from them.
            strSql &= "AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField) "d." & EscapeSqlName(strField) & " = s." & EscapeSqlName(strField)).ToArray) & ")" & vbNewLine
        End If
        If blnInsert Then
            strSql &= "WHEN NOT MATCHED BY TARGET" & vbNewLine
            strSql &= "    THEN INSERT ([PosProductOptionID], [ProductCode], [PosProductOptionOrder], [PosProductOptionTitle], [DefaultProductCode])" & vbNewLine
            strSql &= "    VALUES (s.[PosProductOptionID], s.[ProductCode], s.[PosProductOptionOrder], s.[PosProductOptionTitle], s.[DefaultProductCode])" & vbNewLine
        End If
        If blnDelete Then
            If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
                ' Limits deletion to target rows whose partition columns equal parameters named @
                ' plus the field, for example d.[ProductCode] = @ProductCode. This method adds no
                ' parameters, so whoever passes partitions must add them to the command.
                strSql &= "WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField) "d." & EscapeSqlName(strField) & " = @" & strField).ToArray) & ")" & vbNewLine
            Else
                strSql &= "WHEN NOT MATCHED BY SOURCE" & vbNewLine
            End If
            strSql &= "    THEN DELETE" & vbNewLine
        End If
        If blnUpdate Then
            ' Matched rows are updated only when the source row's flag is 1. Unmatched source rows
            ' are inserted whatever their flag.
            strSql &= "WHEN MATCHED AND " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & vbNewLine
            strSql &= "    THEN UPDATE SET d.[ProductCode] = s.[ProductCode], d.[PosProductOptionOrder] = s.[PosProductOptionOrder], d.[PosProductOptionTitle] = s.[PosProductOptionTitle], d.[DefaultProductCode] = s.[DefaultProductCode]" & vbNewLine
        End If
        ' The trailing semicolon terminates the MERGE, which SQL Server requires. The following
        ' SELECT then returns @Output as the single result set that ProcessMerge reads.
        strSql &= "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbNewLine
        strSql &= "SELECT * FROM @Output"

        ' The returned command carries no parameters.
        Return New SqlCommand(strSql, scConnection, stTransaction) With {.CommandTimeout = DbPcsPosProductOption.SQLTIMEOUT}
    End Function

    ''' <summary>
    ''' Bulk delete all records within base [PosProductOptions] table that have matching records inside [#Source] table
    ''' </summary>
    Protected Shared Function CreateBulkDelete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        ' Uses the same NULL-aware key match as the MERGE, so a NULL key in #Source deletes table
        ' rows whose key is NULL.
        Dim strSql As String = "DELETE d" & vbNewLine &
                               "FROM [PosProductOptions] d" & vbNewLine &
                               "INNER JOIN [#Source] s ON (((d.[PosProductOptionID] IS NOT NULL AND s.[PosProductOptionID] IS NOT NULL AND d.[PosProductOptionID] = s.[PosProductOptionID]) OR (d.[PosProductOptionID] IS NULL AND s.[PosProductOptionID] IS NULL)))"
        Return New SqlCommand(strSql, scConnection, stTransaction) With {.CommandTimeout = DbPcsPosProductOption.SQLTIMEOUT}
    End Function

    ''' <summary>
    ''' Doubles every closing bracket before wrapping the name, so "a]b" becomes "[a]]b]".
    ''' </summary>
    Protected Shared Function EscapeSqlName(ByVal strName As String) As String
        Return "[" & strName.Replace("]", "]]") & "]"
    End Function

    ''' <summary>
    ''' Resolves column positions once per reader by lowercase name, so they can be reused for every
    ''' row of a loop. A missing column gets -1, which the ordinal constructor skips.
    ''' </summary>
    Public NotInheritable Class Ordinals
        Public FieldPosProductOptionID As Integer
        Public FieldProductCode As Integer
        Public FieldPosProductOptionOrder As Integer
        Public FieldPosProductOptionTitle As Integer
        Public FieldDefaultProductCode As Integer

        Public Sub New(ByVal drReader As SqlDataReader, Optional ByVal strFieldPrefix As String = Nothing)
            Dim lstFields As New List(Of String)
            For intField As Integer = 0 To drReader.FieldCount - 1
                lstFields.Add(drReader.GetName(intField).ToLower)
            Next
            ' Looks up the optional prefix plus the column name, both lowercased. Example: prefix
            ' "p_" searches for "p_posproductoptionid". When a name occurs twice, IndexOf returns
            ' the first position.
            Me.FieldPosProductOptionID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "PosProductOptionID").ToLower)
            Me.FieldProductCode = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "ProductCode").ToLower)
            Me.FieldPosProductOptionOrder = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "PosProductOptionOrder").ToLower)
            Me.FieldPosProductOptionTitle = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "PosProductOptionTitle").ToLower)
            Me.FieldDefaultProductCode = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "DefaultProductCode").ToLower)
        End Sub
    End Class

    ''' <summary>
    ''' Total is computed once in the constructor. The fields are public, so editing Inserted,
    ''' Updated or Deleted afterwards does not change Total. Example: New Changes(2, 1, 3) has Total
    ''' 6.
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
    ''' Follows the same steps as GetCount but awaits ExecuteScalarAsync.
    ''' </summary>
    Public Shared Async Function GetCountAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return CInt(Await LoadFromScalarAsync(scCommand))
        End Using
    End Function

    ''' <summary>
    ''' Asynchronous form of LoadAll that returns an empty list for an empty table.
    ''' </summary>
    Public Shared Async Function LoadAllAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of List(Of DbPcsPosProductOption))
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return Await LoadFromCommandListAsync(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Asynchronous form of LoadByID that returns Nothing when no row has the key.
    ''' </summary>
    Public Shared Async Function LoadByIDAsync(ByVal gPosProductOptionID As Guid, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of DbPcsPosProductOption)
        Using scCommand As SqlCommand = CreateSelect({"[PosProductOptionID] = @PosProductOptionID"}, {CreateParam("@PosProductOptionID", SqlDbType.UniqueIdentifier, gPosProductOptionID)}, Nothing, scConnection, stTransaction)
            Return Await LoadFromCommandAsync(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Same branching as Save. The flags are cleared only after the awaited command completes, so a
    ''' failure leaves them unchanged.
    ''' </summary>
    Public Async Function SaveAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task
        If (Me.m_blnIsNew) Then
            Using scCommand As SqlCommand = CreateInsert(scConnection, stTransaction)
                Me.SetParamsInsert(scCommand)
                Await scCommand.ExecuteNonQueryAsync()

                Me.m_blnIsNew = False
                Me.m_blnIsDirty = False
            End Using
        ElseIf (Me.m_blnIsDirty) Then
            Using scCommand As SqlCommand = CreateUpdate(scConnection, stTransaction)
                Me.SetParamsUpdate(scCommand)
                Await scCommand.ExecuteNonQueryAsync()

                Me.m_blnIsNew = False
                Me.m_blnIsDirty = False
            End Using
        End If
    End Function

    Public Async Function DeleteAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task
        ' Returns at once for a never-saved record, just as the synchronous Delete skips it.
        If (Me.m_blnIsNew) Then Return

        Using scCommand As SqlCommand = CreateDelete(scConnection, stTransaction)
            Me.SetParamsDelete(scCommand)
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Filters new or dirty records exactly as the synchronous bulk Save does, then merges with
    ''' delete disabled.
    ''' </summary>
    Public Shared Async Function SaveAsync(ByVal lstRecords As List(Of DbPcsPosProductOption), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
        Dim lstDirty As New LinkedList(Of DbPcsPosProductOption)
        For Each Item In lstRecords
            If Item.m_blnIsNew OrElse Item.m_blnIsDirty Then lstDirty.AddLast(Item)
        Next
        Return Await BulkMergeAsync(lstDirty.ToArray, True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Uploads all records with delete enabled, so table rows missing from the list are removed, as
    ''' in Sync.
    ''' </summary>
    Public Shared Async Function SyncAsync(ByVal lstRecords As List(Of DbPcsPosProductOption), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
        Return Await BulkMergeAsync(lstRecords.ToArray, True, True, True, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Returns the number of table rows removed by the asynchronous bulk delete.
    ''' </summary>
    Public Shared Async Function DeleteAsync(ByVal lstRecords As List(Of DbPcsPosProductOption), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        Return Await BulkDeleteAsync(lstRecords.ToArray, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Mirrors BulkMerge. Await is not permitted inside a Visual Basic Finally block, so the drop
    ''' there uses the blocking DropSourceTempTable, and the exception is captured and rethrown
    ''' afterwards.
    ''' </summary>
    Protected Shared Async Function BulkMergeAsync(ByVal atRecords As DbPcsPosProductOption(), ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Changes)
        Dim oException As Exception = Nothing
        Dim oRet As Changes

        Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)
        Try

            'Upload records to temp table
            Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)

            'Create merge command that will join temp table, insert/update/delete all rows as needed
            Using scCommand As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)

                'Execute merge command and process results
                oRet = Await ProcessMergeAsync(atRecords, scCommand, scConnection, stTransaction)

            End Using

        Catch ex As Exception
            oException = ex
        Finally
            'In avent error occured, drop temp table in case connection is not closed
            If oException Is Nothing OrElse stTransaction Is Nothing Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try
        If oException IsNot Nothing Then Throw oException

        'Mark all records as not new/dirty
        For Each Item In atRecords
            Item.m_blnIsNew = False
            Item.m_blnIsDirty = False
        Next
        Return oRet
    End Function

    ''' <summary>
    ''' Mirrors BulkDelete. The drop in Finally is the synchronous DropSourceTempTable, for the same
    ''' reason as in BulkMergeAsync.
    ''' </summary>
    Protected Shared Async Function BulkDeleteAsync(ByVal atRecords As DbPcsPosProductOption(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Integer)
        Dim oException As Exception = Nothing
        Dim intRet As Integer

        Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)
        Try

            Dim tblData As DataTable = CreateBulkDeleteTable()
            Try
                'Fill temp table with record IDs
                For Each Item In atRecords
                    Dim drNew As DataRow = tblData.NewRow
                    Item.SetRowDelete(drNew)
                    tblData.Rows.Add(drNew)
                Next
                Using scBulk As New Data.SqlClient.SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    scBulk.DestinationTableName = "#Source"
                    For Each Col As DataColumn In tblData.Columns
                        scBulk.ColumnMappings.Add(New SqlBulkCopyColumnMapping(Col.ColumnName, Col.ColumnName))
                    Next
                    Await scBulk.WriteToServerAsync(tblData)
                End Using

            Finally
                If tblData IsNot Nothing Then tblData.Dispose()
            End Try

            'Execute delete command to remove all base table records existing in temp table
            Using scCommand As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                intRet = Await scCommand.ExecuteNonQueryAsync()

            End Using

        Catch ex As Exception
            oException = ex
        Finally
            'In avent error occured, drop temp table in case connection is not closed
            If oException Is Nothing OrElse stTransaction Is Nothing Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try
        If oException IsNot Nothing Then Throw oException
        Return intRet
    End Function

    ''' <summary>
    ''' Counts output actions exactly as ProcessMerge does, reading rows with ReadAsync.
    ''' </summary>
    Protected Shared Async Function ProcessMergeAsync(ByVal atRecords As DbPcsPosProductOption(), ByVal scMerge As SqlCommand, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Changes)
        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer
        Using drMerge As SqlDataReader = Await scMerge.ExecuteReaderAsync
            Try
                While Await drMerge.ReadAsync
                    'Process merge result action
                    Select Case CStr(drMerge(0)).ToLowerInvariant
                        Case "insert"
                            intInserted += 1

                        Case "update"
                            intUpdated += 1

                        Case "delete"
                            intDeleted += 1
                    End Select

                End While
            Finally
                drMerge.Close()
            End Try
        End Using
        Return New Changes(intInserted, intUpdated, intDeleted)
    End Function

    ''' <summary>
    ''' Builds the same DataTable as UploadMergeRecordsToTemp and sends it with WriteToServerAsync.
    ''' Name mapping again leaves __RecordIndex__ to the server's identity.
    ''' </summary>
    Protected Shared Async Function UploadMergeRecordsToTempAsync(ByVal atRecords As DbPcsPosProductOption(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        Using tblData As DataTable = CreateBulkMergeTable()

            'Fill temp table with records
            For Each Item In atRecords
                Dim drNew As DataRow = tblData.NewRow
                Item.SetRowMerge(drNew)
                tblData.Rows.Add(drNew)
            Next
            Using scBulk As New Data.SqlClient.SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                scBulk.DestinationTableName = "#Source"
                For Each Col As DataColumn In tblData.Columns
                    scBulk.ColumnMappings.Add(New SqlBulkCopyColumnMapping(Col.ColumnName, Col.ColumnName))
                Next
                Await scBulk.WriteToServerAsync(tblData)
            End Using

        End Using
    End Function

    ''' <summary>
    ''' The table definition must stay identical to CreateMergeSourceTempTable, because both paths
    ''' share the same merge SQL.
    ''' </summary>
    Protected Shared Async Function CreateMergeSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        Dim strSql As String = "CREATE TABLE [#Source] ([PosProductOptionID] UNIQUEIDENTIFIER, [ProductCode] VARCHAR(MAX), [PosProductOptionOrder] INT, [PosProductOptionTitle] NVARCHAR(MAX), [DefaultProductCode] VARCHAR(MAX), [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
        Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = DbPcsPosProductOption.SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Creates the key-only #Source used by BulkDeleteAsync.
    ''' </summary>
    Protected Shared Async Function CreateDeleteSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        Dim strSql As String = "CREATE TABLE [#Source] ([PosProductOptionID] UNIQUEIDENTIFIER)"
        Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = DbPcsPosProductOption.SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Asynchronous form of DropSourceTempTable. It throws when no #Source exists on the
    ''' connection.
    ''' </summary>
    Protected Shared Async Function DropSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        Dim strSql As String = "DROP TABLE [#Source]"
        Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = DbPcsPosProductOption.SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' ExecuteScalarAsync yields the first column of the first row, or Nothing when no row is
    ''' returned.
    ''' </summary>
    Protected Shared Async Function LoadFromScalarAsync(ByVal scCommand As SqlCommand) As Task(Of Object)
        Return Await scCommand.ExecuteScalarAsync
    End Function

    ''' <summary>
    ''' Awaits a single ReadAsync and builds the record positionally. It returns Nothing when the
    ''' reader is empty.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandAsync(ByVal scCommand As SqlCommand) As Task(Of DbPcsPosProductOption)
        Dim oRet As DbPcsPosProductOption = Nothing
        Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync
            Try

                If Await drReader.ReadAsync Then
                    oRet = New DbPcsPosProductOption(drReader)
                End If

            Finally
                drReader.Close()
            End Try
        End Using
        Return oRet
    End Function

    ''' <summary>
    ''' Builds one record per row positionally, returning an empty list when no rows arrive.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandListAsync(ByVal scCommand As SqlCommand) As Task(Of List(Of DbPcsPosProductOption))
        Dim lstRecords As New List(Of DbPcsPosProductOption)
        Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync
            Try
                While Await drReader.ReadAsync
                    lstRecords.Add(New DbPcsPosProductOption(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using
        Return lstRecords
    End Function

End Class
