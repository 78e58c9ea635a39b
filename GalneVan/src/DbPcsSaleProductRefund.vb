Option Strict On

Imports System.ComponentModel
Imports System.Data
Imports System.Data.SqlClient
Imports System.Runtime.CompilerServices

''' <summary>
''' Each instance maps one row of SaleProductRefunds. m_blnIsNew chooses between INSERT and
''' UPDATE, and m_blnIsDirty is set by every setter except the key's. The bulk methods use both
''' flags the same way.
''' </summary>
Public Class DbPcsSaleProductRefund
    Implements INotifyPropertyChanged

#Region "Change notifications"
    ''' <summary>
    ''' Property has changed event
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
#End Region

#Region "Constants"
    ''' <summary>
    ''' SQL timeout
    ''' </summary>
    Public Const SQLTIMEOUT As Integer = 30

    ''' <summary>
    ''' Field used to determine if the record is set as modified during a bulk update
    ''' </summary>
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"
#End Region

#Region "Data fields"
    ''' <summary>
    ''' The value of DbPcsSaleProductRefund.SaleProductRefundID
    ''' </summary>
    Private m_intSaleProductRefundID As Integer
    ''' <summary>
    ''' The value of DbPcsSaleProductRefund.SaleID
    ''' </summary>
    Private m_intSaleID As Integer
    ''' <summary>
    ''' The value of DbPcsSaleProductRefund.SaleProductID
    ''' </summary>
    Private m_intSaleProductID As Integer
    ''' <summary>
    ''' The value of DbPcsSaleProductRefund.RefundReason
    ''' </summary>
    Private m_strRefundReason As String

    ''' <summary>
    ''' Whether this is a new record
    ''' </summary>
    Private m_blnIsNew As Boolean
    ''' <summary>
    ''' Whether this record requires an update
    ''' </summary>
    Private m_blnIsDirty As Boolean
#End Region

#Region "Static fields"
    ''' <summary>
    ''' SELECT field list
    ''' </summary>
    Public Shared ReadOnly EscapedSelectFields As String() =
        {
            "[SaleProductRefundID]",
            "[SaleID]",
            "[SaleProductID]",
            "[RefundReason]"
        }
#End Region

#Region "Properties"
    ''' <summary>
    ''' Primary key
    ''' </summary>
    Public Property SaleProductRefundID As Integer
        Get
            Return m_intSaleProductRefundID
        End Get
        Set(value As Integer)
            ' Changing the key does not set the dirty flag, so a key change alone is never
            ' written by Save; it only raises PropertyChanged. Insert and merge assign new
            ' keys through this setter so that listeners are told.
            If Not Object.Equals(m_intSaleProductRefundID, value) Then
                m_intSaleProductRefundID = value
                RaisePropertyChanged("SaleProductRefundID")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Not nullable
    ''' </summary>
    Public Property SaleID As Integer
        Get
            Return m_intSaleID
        End Get
        Set(value As Integer)
            If Not Object.Equals(m_intSaleID, value) Then
                m_intSaleID = value
                m_blnIsDirty = True
                RaisePropertyChanged("SaleID")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Not nullable
    ''' </summary>
    Public Property SaleProductID As Integer
        Get
            Return m_intSaleProductID
        End Get
        Set(value As Integer)
            If Not Object.Equals(m_intSaleProductID, value) Then
                m_intSaleProductID = value
                m_blnIsDirty = True
                RaisePropertyChanged("SaleProductID")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Not nullable
    ''' </summary>
    Public Property RefundReason As String
        Get
            Return m_strRefundReason
        End Get
        Set(value As String)
            ' Object.Equals treats Nothing and an empty string as different, so switching
            ' between them marks the record dirty.
            If Not Object.Equals(m_strRefundReason, value) Then
                m_strRefundReason = value
                m_blnIsDirty = True
                RaisePropertyChanged("RefundReason")
            End If
        End Set
    End Property
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New()
        ' A new record has not been saved yet
        m_blnIsNew = True
    End Sub

    ''' <summary>
    ''' Constructor for immediate population using the specified data 
    ''' reader. The data reader is left at the current position.
    ''' </summary>
    ''' <param name="drReader">Data reader to use</param>
    Protected Sub New(drReader As SqlDataReader)
        ' The fixed ordinals 0 to 3 follow the column order written by CreateSelect, so
        ' reordering that list breaks this constructor. A NULL in any column throws here,
        ' because CInt and CStr cannot convert DBNull. The record counts as stored and clean,
        ' so Save sends an UPDATE only after a property change.
        m_intSaleProductRefundID = CInt(drReader(0))
        m_intSaleID = CInt(drReader(1))
        m_intSaleProductID = CInt(drReader(2))
        m_strRefundReason = CStr(drReader(3))
    End Sub

    ''' <summary>
    ''' Constructor for immediate population using the specified data 
    ''' reader. The data reader is left at the current position.
    ''' </summary>
    ''' <param name="drReader">Data reader to use</param>
    ''' <param name="oOrdinals">Ordinals object</param>
    Public Sub New(drReader As SqlDataReader, oOrdinals As Ordinals)
        ' A field whose ordinal is -1 was not in the result set and keeps its default, 0 or
        ' Nothing. The record still counts as stored.
        If oOrdinals.FieldSaleProductRefundID > -1 Then m_intSaleProductRefundID = CInt(drReader(oOrdinals.FieldSaleProductRefundID))
        If oOrdinals.FieldSaleID > -1 Then m_intSaleID = CInt(drReader(oOrdinals.FieldSaleID))
        If oOrdinals.FieldSaleProductID > -1 Then m_intSaleProductID = CInt(drReader(oOrdinals.FieldSaleProductID))
        If oOrdinals.FieldRefundReason > -1 Then m_strRefundReason = CStr(drReader(oOrdinals.FieldRefundReason))
    End Sub
#End Region

#Region "Control"
    ''' <summary>
    ''' Property changed helper function
    ''' </summary>
    ''' <param name="strPropertyName">Property name that has changed</param>
    Protected Sub RaisePropertyChanged(strPropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))
    End Sub
#End Region

#Region "Commands"
    ''' <summary>
    ''' Sets the INSERT command parameters
    ''' </summary>
    ''' <param name="scCommand">Command</param>
    Protected Sub SetParamsInsert(scCommand As SqlCommand)
        ' Positions follow the Add order in CreateInsert. The key is not inserted; it is read
        ' back through OUTPUT INSERTED.
        scCommand.Parameters(0).Value = m_intSaleID
        scCommand.Parameters(1).Value = m_intSaleProductID
        ' RefundReason must not be Nothing when saved. A parameter whose Value is Nothing is
        ' sent as not supplied, so the command fails.
        scCommand.Parameters(2).Value = m_strRefundReason
    End Sub
    ''' <summary>
    ''' Sets the UPDATE command parameters
    ''' </summary>
    ''' <param name="scCommand">Command</param>
    Protected Sub SetParamsUpdate(scCommand As SqlCommand)
        ' Positions follow CreateUpdate, where the key parameter is added first.
        scCommand.Parameters(0).Value = m_intSaleProductRefundID
        scCommand.Parameters(1).Value = m_intSaleID
        scCommand.Parameters(2).Value = m_intSaleProductID
        scCommand.Parameters(3).Value = m_strRefundReason
    End Sub
    ''' <summary>
    ''' Sets the DELETE command parameters
    ''' </summary>
    ''' <param name="scCommand">Command</param>
    Protected Sub SetParamsDelete(scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_intSaleProductRefundID
    End Sub

    ''' <summary>
    ''' Sets data row fields for bulk merge table
    ''' </summary>
    ''' <param name="drRow">Row to set</param>
    Protected Sub SetRowMerge(drRow As DataRow)
        ' Positions follow CreateBulkMergeTable. The dirty flag fills __MODIFIED__, which
        ' decides whether a matched row is updated. A new record that was never changed
        ' uploads 0 but is still inserted.
        drRow(0) = m_intSaleProductRefundID
        drRow(1) = m_intSaleID
        drRow(2) = m_intSaleProductID
        drRow(3) = m_strRefundReason
        drRow(4) = m_blnIsDirty
    End Sub

    ''' <summary>
    ''' Sets data row fields for bulk delete table
    ''' </summary>
    ''' <param name="drRow">Row to set</param>
    Protected Sub SetRowDelete(drRow As DataRow)
        drRow(0) = m_intSaleProductRefundID
    End Sub

    ''' <summary>
    ''' Loads records matching the specified criteria
    ''' </summary>
    ''' <param name="scConnection">Database connection object</param>
    ''' <param name="stTransaction">Optional data transaction</param>
    ''' <returns>Number of results</returns>
    Public Shared Function GetCount(
            scConnection As SqlConnection,
            Optional stTransaction As SqlTransaction = Nothing) As Integer

        Using scCommand As SqlCommand =
            CreateCount(Nothing, Nothing, scConnection, stTransaction)

            ' COUNT(*) without GROUP BY always returns one row, so the scalar is never Nothing
            ' here.
            Return CInt(LoadFromScalar(scCommand))
        End Using
    End Function

    ''' <summary>
    ''' Loads records matching the specified criteria
    ''' </summary>
    ''' <param name="scConnection">Database connection object</param>
    ''' <param name="stTransaction">Optional data transaction</param>
    ''' <returns>Matching records</returns>
    Public Shared Function LoadAll(
            scConnection As SqlConnection,
            Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsSaleProductRefund)

        Using scCommand As SqlCommand =
            CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function


    Public Shared Function LoadByID(
            intSaleProductRefundID As Integer,
            scConnection As SqlConnection,
            Optional stTransaction As SqlTransaction = Nothing) As DbPcsSaleProductRefund

        Using scCommand As SqlCommand =
            CreateSelect({"[SaleProductRefundID] = @SaleProductRefundID"},
            {
                CreateParam("@SaleProductRefundID", SqlDbType.Int, intSaleProductRefundID)
            },
            Nothing, scConnection, stTransaction)

            Return LoadFromCommand(scCommand)
        End Using
    End Function


    ''' <summary>
    ''' Save inserts when the record was never stored, updates only when a non-key property
    ''' changed, and otherwise sends nothing. Flags are cleared only after the command
    ''' succeeded, so a failed Save can be repeated.
    ''' </summary>
    Public Sub Save(
            scConnection As SqlConnection,
            Optional stTransaction As SqlTransaction = Nothing)
        ' Determine if an insert or update is required
        If m_blnIsNew Then
            ' Insert
            Using scCommand As SqlCommand = CreateInsert(scConnection, stTransaction)
                ' Set parameters
                SetParamsInsert(scCommand)

                ' Read single value
                Using drReader As SqlDataReader = scCommand.ExecuteReader
                    Try
                        ' Always call Read before accessing data
                        If drReader.Read Then
                            ' The key is assigned through the property so PropertyChanged
                            ' fires. If no row came back, the key is left as it was, while the
                            ' flags below are still cleared.
                            SaleProductRefundID = CInt(drReader(0))
                        End If

                    Finally
                        ' Close the reader
                        drReader.Close()
                    End Try
                End Using

                ' No longer new nor dirty
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        ElseIf m_blnIsDirty Then
            ' Update changed data
            Using scCommand As SqlCommand = CreateUpdate(scConnection, stTransaction)
                ' Set parameters
                SetParamsUpdate(scCommand)

                ' Execute query
                scCommand.ExecuteNonQuery()

                ' No longer new nor dirty
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Deletes this record from the database
    ''' </summary>
    ''' <param name="scConnection">Database connection object</param>
    ''' <param name="stTransaction">Optional data transaction</param>
    Public Sub Delete(
        scConnection As SqlConnection,
        Optional stTransaction As SqlTransaction = Nothing)

        ' A record that was never stored has no row to delete, so nothing is sent. Its flags
        ' are left unchanged after the delete.
        If Not m_blnIsNew Then
            ' Delete existing
            Using scCommand As SqlCommand = CreateDelete(scConnection, stTransaction)
                ' Set parameters
                SetParamsDelete(scCommand)

                ' Execute query
                scCommand.ExecuteNonQuery()
            End Using
        End If
    End Sub

    Public Shared Function Save(
        lstRecords As List(Of DbPcsSaleProductRefund),
        scConnection As SqlConnection,
        Optional stTransaction As SqlTransaction = Nothing) As Changes

        ' Only new or dirty records are uploaded, so the record indices in the merge output
        ' refer to this filtered array, not to lstRecords. An empty selection still runs the
        ' merge and returns all-zero Changes.
        Dim oSelectedRecords As New LinkedList(Of DbPcsSaleProductRefund)
        For Each dtItem In lstRecords
            If dtItem.m_blnIsNew OrElse
                dtItem.m_blnIsDirty Then

                oSelectedRecords.AddLast(dtItem)
            End If
        Next

        ' Allow insert and update only
        Return BulkMerge(oSelectedRecords.ToArray(), True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' No partition fields are passed, so every destination row whose key is absent from
    ''' lstRecords is deleted. An empty list therefore deletes all rows of SaleProductRefunds.
    ''' Unchanged records must still be in the list to keep their rows, but they are not
    ''' rewritten.
    ''' </summary>
    Public Shared Function Sync(
        lstRecords As List(Of DbPcsSaleProductRefund),
        scConnection As SqlConnection,
        Optional stTransaction As SqlTransaction = Nothing) As Changes

        ' Perform merge
        Return BulkMerge(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
    End Function

    Public Shared Function Delete(
        lstRecords As List(Of DbPcsSaleProductRefund),
        scConnection As SqlConnection,
        Optional stTransaction As SqlTransaction = Nothing) As Integer

        ' Perform bulk delete
        Return BulkDelete(lstRecords.ToArray(), scConnection, stTransaction)
    End Function
    ''' <summary>
    ''' Perform a bulk merge to upsert records
    ''' </summary>
    ''' <param name="atRecords">Array of records to be merged</param>
    ''' <param name="blnInsert">Insert records if they do not exist in the destination table</param>
    ''' <param name="blnUpdate">Update records if they exist in both the source and destination tables</param>
    ''' <param name="blnDelete">Delete records if they exist in the destination table but do not exist in the source table</param>
    ''' <param name="scConnection">Database connection object</param>
    ''' <param name="stTransaction">Optional data transaction</param>
    ''' <returns>Number of modified records</returns>
    Protected Shared Function BulkMerge(
        atRecords() As DbPcsSaleProductRefund,
        blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean,
        scConnection As SqlConnection,
        stTransaction As SqlTransaction) _
        As Changes

        Dim oResult As Changes

        ' Initialise exception
        Dim oException As Exception = Nothing

        ' Create temporary source table
        CreateMergeSourceTempTable(scConnection, stTransaction)
        ' CreateMergeSourceTempTable runs before Try, so if it fails there is no table to
        ' drop.
        Try
            ' Upload records to temporary table
            UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)

            ' Create merge command
            Using scMerge As SqlCommand = CreateBulkMerge(
                blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)

                ' Execute and process query
                oResult = ProcessMerge(atRecords, scMerge, scConnection, stTransaction)
            End Using

        Catch oEx As Exception
            ' Store exception
            oException = oEx
        Finally
            ' After a failure inside the caller's transaction, #Source is left in place.
            ' Rolling back the transaction also undoes its creation. Until that rollback, or
            ' until the session ends, the next bulk call on this connection fails at CREATE
            ' TABLE.
            If oException Is Nothing OrElse stTransaction Is Nothing Then
                ' Delete temporary source table
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try

        ' Throw captured exception
        If oException IsNot Nothing Then
            Throw oException
        End If

        ' Records are no longer new nor dirty
        For Each dtRecord In atRecords
            ' Flags are cleared only after the whole merge succeeded. After a failure every
            ' record keeps its flags and is sent again by the next Save.
            dtRecord.m_blnIsNew = False
            dtRecord.m_blnIsDirty = False
        Next

        Return oResult
    End Function
    ''' <summary>
    ''' Perform a bulk delete
    ''' </summary>
    ''' <param name="atRecords">Records to be deleted</param>
    ''' <param name="scConnection">Database connection object</param>
    ''' <param name="stTransaction">Optional data transaction</param>
    ''' <returns>Number of deleted records</returns>
    Protected Shared Function BulkDelete(
        atRecords() As DbPcsSaleProductRefund,
        scConnection As SqlConnection,
        stTransaction As SqlTransaction) _
        As Integer

        ' Initialise exception
        Dim oException As Exception = Nothing

        ' Create temporary source table
        CreateDeleteSourceTempTable(scConnection, stTransaction)
        Try
            ' Write data to the database
            Using dtSource As DataTable = CreateBulkDeleteTable()
                For Each dtRecord In atRecords
                    Dim drNewRow As DataRow = dtSource.NewRow
                    dtRecord.SetRowDelete(drNewRow)
                    dtSource.Rows.Add(drNewRow)
                Next

                ' Create bulk copier
                Using scCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    ' Set destination table name
                    scCopy.DestinationTableName = "#Source"

                    ' Define mappings
                    For Each dcColumn As DataColumn In dtSource.Columns
                        ' SqlBulkCopy keeps its own default timeout of 30 seconds; SQLTIMEOUT
                        ' is not applied to the copy.
                        scCopy.ColumnMappings.Add(
                            New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                    Next

                    ' Finally write the records
                    scCopy.WriteToServer(dtSource)
                End Using
            End Using

            ' Create delete command
            Using scDelete As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                ' Execute and process query
                Return scDelete.ExecuteNonQuery()
            End Using

        Catch oEx As Exception
            ' Store exception
            oException = oEx
        Finally
            ' This also runs after the Return inside Try, so the table is dropped before the
            ' deleted count reaches the caller. After a failure under a transaction, #Source
            ' is kept, as in BulkMerge.
            If oException Is Nothing OrElse stTransaction Is Nothing Then
                ' Delete temporary source table
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try

        ' Throw captured exception
        If oException IsNot Nothing Then
            Throw oException
        End If

        ' Default
        Return Nothing
    End Function
    ''' <summary>
    ''' Processes the merge query and updates the records with new keys.
    ''' This function can be updated to perform additional processing.
    ''' </summary>
    ''' <param name="atRecords">Array of records to be merged</param>
    ''' <param name="scMerge">Merge SqlCommand</param>
    ''' <param name="scConnection">Database connection object</param>
    ''' <param name="stTransaction">Optional data transaction</param>
    ''' <returns>Numbers of inserted, updated and deleted records</returns>
    Protected Shared Function ProcessMerge(
        atRecords() As DbPcsSaleProductRefund,
        scMerge As SqlCommand,
        scConnection As SqlConnection,
        stTransaction As SqlTransaction) _
        As Changes

        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer

        ' Execute and process query
        Using drReader As SqlDataReader = scMerge.ExecuteReader
            Try
                ' One row is read per destination row the MERGE touched. Matched records whose
                ' modified flag is 0 produce no row and are not counted.
                While drReader.Read
                    ' Fix any keys
                    If Not drReader.IsDBNull(2) Then
                        ' __RecordIndex__ comes from the IDENTITY(0, 1) column of #Source,
                        ' which numbers rows in upload order, so it is the record's position
                        ' in atRecords. For example, the third record uploaded gets index 2.
                        ' For an updated row the key read back is the record's existing key,
                        ' so only inserted records get a new key.
                        atRecords(CInt(drReader(2))).SaleProductRefundID = CInt(drReader(0))
                    End If

                    ' Update metrics
                    Select Case CStr(drReader(1)).ToLowerInvariant
                        ' $action yields INSERT, UPDATE or DELETE in upper case; the text is
                        ' lowered first so these cases match.
                        Case "insert"
                            intInserted += 1

                        Case "update"
                            intUpdated += 1

                        Case "delete"
                            intDeleted += 1
                    End Select
                End While

            Finally
                ' Always call Close when done reading.
                drReader.Close()
            End Try
        End Using

        ' Default
        Return New Changes(intInserted, intUpdated, intDeleted)
    End Function
    ''' <summary>
    ''' Upload records to temporary source table to be merged
    ''' </summary>
    ''' <param name="atRecords">Array of records to be merged</param>
    ''' <param name="scConnection">Database connection object</param>
    ''' <param name="stTransaction">Optional data transaction</param>
    Protected Shared Sub UploadMergeRecordsToTemp(
        atRecords() As DbPcsSaleProductRefund,
        scConnection As SqlConnection,
        stTransaction As SqlTransaction)

        ' Rows are added in atRecords order; ProcessMerge relies on this to turn
        ' __RecordIndex__ back into an array position.
        Using dtSource As DataTable = CreateBulkMergeTable()
            For Each dtRecord In atRecords
                Dim drNewRow As DataRow = dtSource.NewRow
                dtRecord.SetRowMerge(drNewRow)
                dtSource.Rows.Add(drNewRow)
            Next

            ' Create bulk copier
            Using scCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                ' Set destination table name
                scCopy.DestinationTableName = "#Source"

                ' Define mappings
                For Each dcColumn As DataColumn In dtSource.Columns
                    ' Mapping by name is required. #Source places __RecordIndex__ before
                    ' __MODIFIED__, and the DataTable has no __RecordIndex__ column, so
                    ' mapping by position would misalign the last column.
                    scCopy.ColumnMappings.Add(
                        New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                Next

                ' Finally write the records
                scCopy.WriteToServer(dtSource)
            End Using
        End Using
    End Sub
#End Region

#Region "Commands (static)"
    ''' <summary>
    ''' #Source is local to the session and has the same name as the delete table, so only one
    ''' bulk operation may run on a connection at a time. Creating it per call restarts the
    ''' IDENTITY numbering at 0, which ProcessMerge needs to map output rows back to array
    ''' positions.
    ''' </summary>
    Protected Shared Sub CreateMergeSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
        Dim strSql As String = "CREATE TABLE [#Source] (" &
            "[SaleProductRefundID] INT, " &
            "[SaleID] INT, " &
            "[SaleProductID] INT, " &
            "[RefundReason] NVARCHAR(MAX), " &
            "[__RecordIndex__] BIGINT IDENTITY(0, 1), " &
            "[__MODIFIED__] BIT NOT NULL)"

        Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
            ' CommandTimeout counts seconds, so an SQLTIMEOUT of 30 allows 30 s
            ' before a command is cancelled.
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub
    Protected Shared Sub CreateDeleteSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
        Dim strSql As String = "CREATE TABLE [#Source] (" &
                            "[SaleProductRefundID] INT)"

        Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    Protected Shared Sub DropSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
        Dim strSql As String = "DROP TABLE [#Source]"

        Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Column order must match the indices in SetRowMerge, and names must match #Source,
    ''' because the bulk copy maps by name. __RecordIndex__ is left out so the server numbers
    ''' the rows.
    ''' </summary>
    Protected Shared Function CreateBulkMergeTable() As DataTable
        Dim dtTable As New DataTable("SaleProductRefunds")
        dtTable.Columns.Add("SaleProductRefundID", GetType(Integer))
        dtTable.Columns.Add("SaleID", GetType(Integer))
        dtTable.Columns.Add("SaleProductID", GetType(Integer))
        dtTable.Columns.Add("RefundReason", GetType(String))
        dtTable.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        Return dtTable
    End Function

    ''' <summary>
    ''' The same naming rule applies here; the single column holds the keys to remove.
    ''' </summary>
    Protected Shared Function CreateBulkDeleteTable() As DataTable
        Dim dtTable As New DataTable("SaleProductRefunds")
        dtTable.Columns.Add("SaleProductRefundID", GetType(Integer))
        Return dtTable
    End Function

    Protected Shared Function LoadFromScalar(scCommand As SqlCommand) As Object
        Return scCommand.ExecuteScalar
    End Function

    ''' <summary>
    ''' Only the first row is read, and the result is Nothing when the command yields no rows.
    ''' </summary>
    Protected Shared Function LoadFromCommand(scCommand As SqlCommand) As DbPcsSaleProductRefund
        Dim dcRecord As DbPcsSaleProductRefund = Nothing

        Using drReader As SqlDataReader = scCommand.ExecuteReader
            Try
                If drReader.Read Then
                    dcRecord = New DbPcsSaleProductRefund(drReader)
                End If

            Finally
                drReader.Close()
            End Try
        End Using

        Return dcRecord
    End Function

    Protected Shared Function LoadFromCommandList(scCommand As SqlCommand) As List(Of DbPcsSaleProductRefund)
        Dim lstRecords As New List(Of DbPcsSaleProductRefund)

        Using drReader As SqlDataReader = scCommand.ExecuteReader
            Try
                While drReader.Read
                    lstRecords.Add(New DbPcsSaleProductRefund(drReader))
                End While

            Finally
                drReader.Close()
            End Try
        End Using

        Return lstRecords
    End Function

    Protected Shared Function CreateParam(
        strName As String,
        sdtType As SqlDbType,
        objValue As Object) _
        As SqlParameter

        Return New SqlParameter(strName, sdtType) With {
            .Value = objValue
        }
    End Function

    Protected Shared Function CreateCount(
        astrWhere() As String,
        aspParams() As SqlParameter,
        scConnection As SqlConnection,
        stTransaction As SqlTransaction) _
        As SqlCommand

        ' Build basic sql
        Dim strSql As String = "SELECT COUNT(*)" & vbNewLine &
            "FROM [SaleProductRefunds]"

        ' Add where
        If (astrWhere IsNot Nothing) AndAlso (astrWhere.Length > 0) Then
            ' Clauses are joined with AND, each in parentheses. For example, {"[SaleID] =
            ' @SaleID", "[SaleProductID] = @SaleProductID"} gives WHERE ([SaleID] = @SaleID)
            ' AND ([SaleProductID] = @SaleProductID). The clauses are raw SQL, so values
            ' belong in aspParams.
            strSql &= vbNewLine & "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")"
        End If

        ' Create command
        Dim scCommand As New SqlCommand(strSql, scConnection, stTransaction)

        ' Set command timeout
        scCommand.CommandTimeout = SQLTIMEOUT

        ' Add parameters
        If (aspParams IsNot Nothing) AndAlso (aspParams.Length > 0) Then
            scCommand.Parameters.AddRange(aspParams)
        End If

        Return scCommand
    End Function

    Protected Shared Function CreateSelect(
        astrWhere() As String,
        aspParams() As SqlParameter,
        astrSort() As String,
        scConnection As SqlConnection,
        stTransaction As SqlTransaction) _
        As SqlCommand

        ' A limit of -1 means no TOP clause.
        Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)
    End Function

    Protected Shared Function CreateSelect(
        astrWhere() As String,
        aspParams() As SqlParameter,
        astrSort() As String,
        intLimit As Integer,
        scConnection As SqlConnection,
        stTransaction As SqlTransaction) _
        As SqlCommand

        ' Build basic sql
        Dim strSql As String

        If intLimit < 0 Then
            strSql = "SELECT "
        Else
            ' For example, intLimit 10 gives SELECT TOP (10), and 0 returns no rows.
            strSql = "SELECT TOP (" & intLimit & ") "
        End If

        ' The reader constructor reads these columns by position, in this order.
        strSql &= "[SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason]" & vbNewLine &
            "FROM [SaleProductRefunds]"

        ' Add where
        If (astrWhere IsNot Nothing) AndAlso (astrWhere.Length > 0) Then
            strSql &= vbNewLine & "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")"
        End If

        ' Add order by
        If (astrSort IsNot Nothing) AndAlso (astrSort.Length > 0) Then
            ' Sort terms are raw SQL joined with commas, for example {"[SaleID]",
            ' "[SaleProductID] DESC"}.
            strSql &= vbNewLine & "ORDER BY " & String.Join(", ", astrSort)
        End If

        ' Create command
        Dim scCommand As New SqlCommand(strSql, scConnection, stTransaction)

        ' Set command timeout
        scCommand.CommandTimeout = SQLTIMEOUT

        ' Add parameters
        If (aspParams IsNot Nothing) AndAlso (aspParams.Length > 0) Then
            scCommand.Parameters.AddRange(aspParams)
        End If

        Return scCommand
    End Function

    Protected Shared Function CreateInsert(
        scConnection As SqlConnection,
        stTransaction As SqlTransaction) _
        As SqlCommand

        ' Build insert query
        Dim strSql As String = "DECLARE @Output TABLE([SaleProductRefundID] INT);" & vbNewLine &
            "INSERT INTO [SaleProductRefunds] " &
            "([SaleID], [SaleProductID], [RefundReason])" & vbNewLine &
            "OUTPUT INSERTED.[SaleProductRefundID] INTO @Output" & vbNewLine &
            "VALUES (@SaleID, @SaleProductID, @RefundReason);" & vbNewLine &
            "SELECT * FROM @Output"

        ' Create insert command
        Dim scCommand As New SqlCommand(strSql, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }
        ' The Add order fixes the positions SetParamsInsert writes to. The SELECT from @Output
        ' returns the new key as the single result row.
        scCommand.Parameters.Add("@SaleID", SqlDbType.Int)
        scCommand.Parameters.Add("@SaleProductID", SqlDbType.Int)
        scCommand.Parameters.Add("@RefundReason", SqlDbType.NVarChar)
        Return scCommand
    End Function

    Protected Shared Function CreateUpdate(
        scConnection As SqlConnection,
        stTransaction As SqlTransaction) _
        As SqlCommand

        ' Build update query
        Dim strSql As String = "UPDATE [SaleProductRefunds]" & vbNewLine &
            "SET [SaleID] = @SaleID, [SaleProductID] = @SaleProductID, [RefundReason] = @RefundReason" & vbNewLine &
            "WHERE ([SaleProductRefundID] = @SaleProductRefundID)"

        ' Create update command
        Dim scCommand As New SqlCommand(strSql, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }
        ' The key is added first to match SetParamsUpdate.
        scCommand.Parameters.Add("@SaleProductRefundID", SqlDbType.Int)
        scCommand.Parameters.Add("@SaleID", SqlDbType.Int)
        scCommand.Parameters.Add("@SaleProductID", SqlDbType.Int)
        scCommand.Parameters.Add("@RefundReason", SqlDbType.NVarChar)
        Return scCommand
    End Function

    Protected Shared Function CreateDelete(
        scConnection As SqlConnection,
        stTransaction As SqlTransaction) _
        As SqlCommand

        ' Build delete query
        Dim strSql As String = "DELETE FROM [SaleProductRefunds]" & vbNewLine &
            "WHERE [SaleProductRefundID] = @SaleProductRefundID"

        ' Create delete command
        Dim scCommand As New SqlCommand(strSql, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }
        scCommand.Parameters.Add("@SaleProductRefundID", SqlDbType.Int)
        Return scCommand
    End Function

    ''' <summary>
    ''' Create MERGE statement for upsert for bulk processing
    ''' </summary>
    ''' <param name="blnInsert">Insert records if they do not exist in the destination table</param>
    ''' <param name="blnUpdate">Update records if they exist in both the source and destination tables</param>
    ''' <param name="blnDelete">Delete records if they exist in the destination table but do not exist in the source table</param>
    ''' <param name="astrPartitionFields">List of fields by which results are partitioned</param>
    ''' <param name="scConnection">Database connection object</param>
    ''' <param name="stTransaction">Optional data transaction</param>
    ''' <returns>SqlCommand object to execute</returns>
    Protected Shared Function CreateBulkMerge(
        blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean,
        astrPartitionFields() As String,
        scConnection As SqlConnection,
        stTransaction As SqlTransaction) _
        As SqlCommand

        ' A new record is uploaded with key 0, not NULL, so it is inserted only when no
        ' destination row has key 0. OUTPUT goes INTO a table variable because a plain OUTPUT
        ' clause is rejected when the target table has enabled triggers.
        Dim strSql As String = "DECLARE @Output TABLE([SaleProductRefundID] INT, " &
            "[__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbNewLine &
            "MERGE INTO [SaleProductRefunds] AS d" & vbNewLine &
            "USING [#Source] AS s" & vbNewLine &
            "ON (((d.[SaleProductRefundID] IS NOT NULL AND s.[SaleProductRefundID] IS NOT NULL AND " &
                "d.[SaleProductRefundID] = s.[SaleProductRefundID]) OR " &
                "(d.[SaleProductRefundID] IS NULL AND s.[SaleProductRefundID] IS NULL)))" & vbNewLine

        ' Check for partition fields
        If (astrPartitionFields IsNot Nothing) AndAlso (astrPartitionFields.Length > 0) Then
            ' This is appended after the closing parenthesis but still extends the ON
            ' condition, because no WHEN clause has been written yet.
            strSql &= "AND (" & String.Join(") AND (", astrPartitionFields.Select(
                Function(strField)
                    Return "d." & EscapeSqlName(strField) & " = s." & EscapeSqlName(strField)
                End Function).ToArray) & ")" & vbNewLine
        End If

        ' Check for insert
        If blnInsert Then
            strSql &= "WHEN NOT MATCHED BY TARGET" & vbNewLine
            strSql &= "    THEN INSERT ([SaleID], [SaleProductID], [RefundReason])" & vbNewLine
            strSql &= "    VALUES (s.[SaleID], s.[SaleProductID], s.[RefundReason])" & vbNewLine
        End If

        ' Check for delete (remove in source but exists in destination)
        If blnDelete Then
            ' Check for partition fields
            If (astrPartitionFields IsNot Nothing) AndAlso (astrPartitionFields.Length > 0) Then
                strSql &= "WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", astrPartitionFields.Select(
                    Function(strField)
                        ' Each partition field refers to a parameter named @ plus the raw
                        ' field name. This function adds no such parameter, so the caller must
                        ' add one per field before executing; for example, field SaleID needs
                        ' @SaleID.
                        Return "d." & EscapeSqlName(strField) & " = @" & strField
                    End Function).ToArray) & ")" & vbNewLine
            Else
                strSql &= "WHEN NOT MATCHED BY SOURCE" & vbNewLine
            End If

            strSql &= "    THEN DELETE" & vbNewLine
        End If

        ' Check for update
        If blnUpdate Then
            ' The unqualified __MODIFIED__ resolves to the source column, as only #Source has
            ' it. Records uploaded with flag 0 are matched but left unchanged, while new
            ' records are inserted whatever their flag.
            strSql &= "WHEN MATCHED AND " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & vbNewLine
            strSql &= "    THEN UPDATE SET d.[SaleID] = s.[SaleID], " &
                    "d.[SaleProductID] = s.[SaleProductID], " &
                    "d.[RefundReason] = s.[RefundReason]" & vbNewLine
        End If

        ' For a deleted row, INSERTED.[SaleProductRefundID] and s.[__RecordIndex__] are both
        ' NULL. ProcessMerge relies on the NULL index to skip the key assignment.
        strSql &= "OUTPUT INSERTED.[SaleProductRefundID], $action, " &
            "s.[__RecordIndex__] INTO @Output;" & vbNewLine
        strSql &= "SELECT * FROM @Output"

        ' Create merge command
        Return New SqlCommand(strSql, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
    End Function
    ''' <summary>
    ''' Creates a bulk delete command
    ''' </summary>
    ''' <param name="scConnection">Database connection object</param>
    ''' <param name="stTransaction">Optional data transaction</param>
    ''' <returns>SqlCommand object to execute</returns>
    Protected Shared Function CreateBulkDelete(
        scConnection As SqlConnection,
        stTransaction As SqlTransaction) _
        As SqlCommand

        ' Each destination row whose key appears in #Source is removed. A key listed twice
        ' still deletes one row, so the count can be lower than the number of records. The
        ' records are not flagged new again afterwards.
        Dim strSql As String = "DELETE d" & vbNewLine &
            "FROM [SaleProductRefunds] d" & vbNewLine &
            "INNER JOIN [#Source] s ON (((d.[SaleProductRefundID] IS NOT NULL AND s.[SaleProductRefundID] IS NOT NULL AND " &
                "d.[SaleProductRefundID] = s.[SaleProductRefundID]) OR " &
                "(d.[SaleProductRefundID] IS NULL AND s.[SaleProductRefundID] IS NULL)))"

        ' Create delete command
        Return New SqlCommand(strSql, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
    End Function

    Protected Shared Function EscapeSqlName(strName As String) As String
        ' Closing brackets are doubled, so a]b becomes [a]]b].
        Return "[" & strName.Replace("]", "]]") & "]"
    End Function

    Public Shared Function LoadBySaleIDProductID(
        intSaleID As Integer,
        intProductID As Integer,
        scConnection As SqlConnection,
        Optional stTransaction As SqlTransaction = Nothing) As DbPcsSaleProductRefund

        ' intProductID is compared with the SaleProductID column. There is no ORDER BY, so
        ' when several rows match, which one is returned is unspecified; the result is Nothing
        ' when none match.
        Dim strWheres As String() = {"[SaleID] = @SaleID", "[SaleProductID] = @SaleProductID"}
        Dim spParams As SqlParameter() = {
            CreateParam("@SaleID", SqlDbType.Int, intSaleID),
            CreateParam("@SaleProductID", SqlDbType.Int, intProductID)}
        Using scCommand As SqlCommand =
            CreateSelect(
                strWheres,
            spParams,
                Nothing,
                scConnection, stTransaction)
            Return LoadFromCommand(scCommand)
        End Using
    End Function
#End Region

#Region "Utility classes"
    Public NotInheritable Class Ordinals
        Public FieldSaleProductRefundID As Integer
        Public FieldSaleID As Integer
        Public FieldSaleProductID As Integer
        Public FieldRefundReason As Integer

        ''' <summary>
        ''' Names are compared in lower case, so matching ignores case. With prefix "r_", the
        ''' column r_SaleID is used for SaleID. A missing column gives -1, and with duplicate
        ''' names the first one wins.
        ''' </summary>
        Public Sub New(drReader As SqlDataReader, Optional strFieldPrefix As String = Nothing)
            ' Create fields list
            Dim lstFields As New List(Of String)

            For intIndex As Integer = 0 To drReader.FieldCount - 1
                ' Add field
                lstFields.Add(drReader.GetName(intIndex).ToLower)
            Next

            ' Find ordinals
            Me.FieldSaleProductRefundID = lstFields.IndexOf(
                (If(strFieldPrefix, String.Empty) & "SaleProductRefundID").ToLower)
            Me.FieldSaleID = lstFields.IndexOf(
                (If(strFieldPrefix, String.Empty) & "SaleID").ToLower)
            Me.FieldSaleProductID = lstFields.IndexOf(
                (If(strFieldPrefix, String.Empty) & "SaleProductID").ToLower)
            Me.FieldRefundReason = lstFields.IndexOf(
                (If(strFieldPrefix, String.Empty) & "RefundReason").ToLower)
        End Sub
    End Class

    ''' <summary>
    ''' Total is the sum of the three counts; for example, 3 inserted, 2 updated and 1 deleted
    ''' give a Total of 6.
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
#End Region

#Region "Commands (async)"
    ''' <summary>
    ''' Counts all records asynchronously
    ''' </summary>
    ''' <param name="scConnection">Database connection object</param>
    ''' <param name="stTransaction">Optional data transaction</param>
    ''' <returns>Number of results</returns>
    Public Shared Async Function GetCountAsync(
            scConnection As SqlConnection,
            Optional stTransaction As SqlTransaction = Nothing) As Task(Of Integer)

        Using scCommand As SqlCommand =
            CreateCount(Nothing, Nothing, scConnection, stTransaction)

            Return CInt(Await LoadFromScalarAsync(scCommand))
        End Using
    End Function

    ''' <summary>
    ''' Loads all records asynchronously
    ''' </summary>
    ''' <param name="scConnection">Database connection object</param>
    ''' <param name="stTransaction">Optional data transaction</param>
    ''' <returns>Matching records</returns>
    Public Shared Async Function LoadAllAsync(
            scConnection As SqlConnection,
            Optional stTransaction As SqlTransaction = Nothing) As Task(Of List(Of DbPcsSaleProductRefund))

        Using scCommand As SqlCommand =
            CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return Await LoadFromCommandListAsync(scCommand)
        End Using
    End Function

    Public Shared Async Function LoadByIDAsync(
            intSaleProductRefundID As Integer,
            scConnection As SqlConnection,
            Optional stTransaction As SqlTransaction = Nothing) As Task(Of DbPcsSaleProductRefund)

        Using scCommand As SqlCommand =
            CreateSelect({"[SaleProductRefundID] = @SaleProductRefundID"},
            {
                CreateParam("@SaleProductRefundID", SqlDbType.Int, intSaleProductRefundID)
            },
            Nothing, scConnection, stTransaction)

            Return Await LoadFromCommandAsync(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' This mirrors Save, with the same flag handling but with the commands awaited.
    ''' </summary>
    Public Async Function SaveAsync(
            scConnection As SqlConnection,
            Optional stTransaction As SqlTransaction = Nothing) As Task
        ' Determine if an insert or update is required
        If m_blnIsNew Then
            ' Insert
            Using scCommand As SqlCommand = CreateInsert(scConnection, stTransaction)
                ' Set parameters
                SetParamsInsert(scCommand)

                ' Read single value
                Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync
                    Try
                        ' Always call Read before accessing data
                        If Await drReader.ReadAsync Then
                            SaleProductRefundID = CInt(drReader(0))
                        End If

                    Finally
                        ' Close the reader
                        drReader.Close()
                    End Try
                End Using

                ' No longer new nor dirty
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        ElseIf m_blnIsDirty Then
            ' Update changed data
            Using scCommand As SqlCommand = CreateUpdate(scConnection, stTransaction)
                ' Set parameters
                SetParamsUpdate(scCommand)

                ' Execute query
                Await scCommand.ExecuteNonQueryAsync

                ' No longer new nor dirty
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        End If
    End Function

    ''' <summary>
    ''' Deletes this record from the database asynchronously
    ''' </summary>
    ''' <param name="scConnection">Database connection object</param>
    ''' <param name="stTransaction">Optional data transaction</param>
    Public Async Function DeleteAsync(
        scConnection As SqlConnection,
        Optional stTransaction As SqlTransaction = Nothing) As Task

        If Not m_blnIsNew Then
            ' Delete existing
            Using scCommand As SqlCommand = CreateDelete(scConnection, stTransaction)
                ' Set parameters
                SetParamsDelete(scCommand)

                ' Execute query
                Await scCommand.ExecuteNonQueryAsync
            End Using
        End If
    End Function

    Public Shared Async Function SaveAsync(
        lstRecords As List(Of DbPcsSaleProductRefund),
        scConnection As SqlConnection,
        Optional stTransaction As SqlTransaction = Nothing) As Task(Of Changes)

        Dim oSelectedRecords As New LinkedList(Of DbPcsSaleProductRefund)
        For Each dtItem In lstRecords
            If dtItem.m_blnIsNew OrElse
                dtItem.m_blnIsDirty Then

                oSelectedRecords.AddLast(dtItem)
            End If
        Next

        ' Allow insert and update only
        Return Await BulkMergeAsync(oSelectedRecords.ToArray(), True, True, False, scConnection, stTransaction)
    End Function

    Public Shared Async Function SyncAsync(
        lstRecords As List(Of DbPcsSaleProductRefund),
        scConnection As SqlConnection,
        Optional stTransaction As SqlTransaction = Nothing) As Task(Of Changes)

        ' Perform merge
        Return Await BulkMergeAsync(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
    End Function

    Public Shared Async Function DeleteAsync(
        lstRecords As List(Of DbPcsSaleProductRefund),
        scConnection As SqlConnection,
        Optional stTransaction As SqlTransaction = Nothing) As Task(Of Integer)

        ' Perform bulk delete
        Return Await BulkDeleteAsync(lstRecords.ToArray(), scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Perform a bulk merge to upsert records asynchronously
    ''' </summary>
    ''' <param name="atRecords">Array of records to be merged</param>
    ''' <param name="blnInsert">Insert records if they do not exist in the destination table</param>
    ''' <param name="blnUpdate">Update records if they exist in both the source and destination tables</param>
    ''' <param name="blnDelete">Delete records if they exist in the destination table but do not exist in the source table</param>
    ''' <param name="scConnection">Database connection object</param>
    ''' <param name="stTransaction">Optional data transaction</param>
    ''' <returns>Number of modified records</returns>
    Protected Shared Async Function BulkMergeAsync(
        atRecords() As DbPcsSaleProductRefund,
        blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean,
        scConnection As SqlConnection,
        stTransaction As SqlTransaction) _
        As Task(Of Changes)

        Dim oResult As Changes

        ' Initialise exception
        Dim oException As Exception = Nothing

        ' Create temporary source table
        Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)
        Try
            ' Upload records to temporary table
            Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)

            ' Create merge command
            Using scMerge As SqlCommand = CreateBulkMerge(
                blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)

                ' Execute and process query
                oResult = Await ProcessMergeAsync(atRecords, scMerge, scConnection, stTransaction)
            End Using

        Catch oEx As Exception
            ' Store exception
            oException = oEx
        Finally
            ' Visual Basic does not allow Await in a Finally block, so the table is dropped
            ' with the blocking call here. The transaction rule is the same as in BulkMerge.
            If oException Is Nothing OrElse stTransaction Is Nothing Then
                ' Delete temporary source table
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try

        ' Throw captured exception
        If oException IsNot Nothing Then
            Throw oException
        End If

        ' Records are no longer new nor dirty
        For Each dtRecord In atRecords
            dtRecord.m_blnIsNew = False
            dtRecord.m_blnIsDirty = False
        Next

        Return oResult
    End Function

    ''' <summary>
    ''' Perform a bulk delete asynchronously
    ''' </summary>
    ''' <param name="atRecords">Records to be deleted</param>
    ''' <param name="scConnection">Database connection object</param>
    ''' <param name="stTransaction">Optional data transaction</param>
    ''' <returns>Number of deleted records</returns>
    Protected Shared Async Function BulkDeleteAsync(
        atRecords() As DbPcsSaleProductRefund,
        scConnection As SqlConnection,
        stTransaction As SqlTransaction) _
        As Task(Of Integer)

        Dim intResult As Integer

        ' Initialise exception
        Dim oException As Exception = Nothing

        ' Create temporary source table
        Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)
        Try
            ' Write data to the database
            Using dtSource As DataTable = CreateBulkDeleteTable()
                For Each dtRecord In atRecords
                    Dim drNewRow As DataRow = dtSource.NewRow
                    dtRecord.SetRowDelete(drNewRow)
                    dtSource.Rows.Add(drNewRow)
                Next

                ' Create bulk copier
                Using scCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    ' Set destination table name
                    scCopy.DestinationTableName = "#Source"

                    ' Define mappings
                    For Each dcColumn As DataColumn In dtSource.Columns
                        scCopy.ColumnMappings.Add(
                            New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                    Next

                    ' Finally write the records
                    Await scCopy.WriteToServerAsync(dtSource)
                End Using
            End Using

            ' Create delete command
            Using scDelete As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                ' Execute and process query
                intResult = Await scDelete.ExecuteNonQueryAsync
            End Using

        Catch oEx As Exception
            ' Store exception
            oException = oEx
        Finally
            If oException Is Nothing OrElse stTransaction Is Nothing Then
                ' Delete temporary source table
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try

        ' Throw captured exception
        If oException IsNot Nothing Then
            Throw oException
        End If

        Return intResult
    End Function

    ''' <summary>
    ''' Processes the merge query asynchronously and updates the records with new keys.
    ''' </summary>
    ''' <param name="atRecords">Array of records to be merged</param>
    ''' <param name="scMerge">Merge SqlCommand</param>
    ''' <param name="scConnection">Database connection object</param>
    ''' <param name="stTransaction">Optional data transaction</param>
    ''' <returns>Numbers of inserted, updated and deleted records</returns>
    Protected Shared Async Function ProcessMergeAsync(
        atRecords() As DbPcsSaleProductRefund,
        scMerge As SqlCommand,
        scConnection As SqlConnection,
        stTransaction As SqlTransaction) _
        As Task(Of Changes)

        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer

        ' Execute and process query
        Using drReader As SqlDataReader = Await scMerge.ExecuteReaderAsync
            Try
                ' Key assignment and counting work the same way as in ProcessMerge.
                While Await drReader.ReadAsync
                    ' Fix any keys
                    If Not drReader.IsDBNull(2) Then
                        atRecords(CInt(drReader(2))).SaleProductRefundID = CInt(drReader(0))
                    End If

                    ' Update metrics
                    Select Case CStr(drReader(1)).ToLowerInvariant
                        Case "insert"
                            intInserted += 1

                        Case "update"
                            intUpdated += 1

                        Case "delete"
                            intDeleted += 1
                    End Select
                End While

            Finally
                ' Always call Close when done reading.
                drReader.Close()
            End Try
        End Using

        ' Default
        Return New Changes(intInserted, intUpdated, intDeleted)
    End Function

    ''' <summary>
    ''' Upload records to temporary source table to be merged asynchronously
    ''' </summary>
    ''' <param name="atRecords">Array of records to be merged</param>
    ''' <param name="scConnection">Database connection object</param>
    ''' <param name="stTransaction">Optional data transaction</param>
    Protected Shared Async Function UploadMergeRecordsToTempAsync(
        atRecords() As DbPcsSaleProductRefund,
        scConnection As SqlConnection,
        stTransaction As SqlTransaction) As Task

        Using dtSource As DataTable = CreateBulkMergeTable()
            For Each dtRecord In atRecords
                Dim drNewRow As DataRow = dtSource.NewRow
                dtRecord.SetRowMerge(drNewRow)
                dtSource.Rows.Add(drNewRow)
            Next

            ' Create bulk copier
            Using scCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                ' Set destination table name
                scCopy.DestinationTableName = "#Source"

                ' Define mappings
                For Each dcColumn As DataColumn In dtSource.Columns
                    scCopy.ColumnMappings.Add(
                        New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                Next

                ' Finally write the records
                Await scCopy.WriteToServerAsync(dtSource)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' This must define the same table as CreateMergeSourceTempTable; the merge command and the
    ''' upload depend on that layout.
    ''' </summary>
    Protected Shared Async Function CreateMergeSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
        Dim strSql As String = "CREATE TABLE [#Source] (" &
            "[SaleProductRefundID] INT, " &
            "[SaleID] INT, " &
            "[SaleProductID] INT, " &
            "[RefundReason] NVARCHAR(MAX), " &
            "[__RecordIndex__] BIGINT IDENTITY(0, 1), " &
            "[__MODIFIED__] BIT NOT NULL)"

        Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync
        End Using
    End Function

    ''' <summary>
    ''' This must define the same table as CreateDeleteSourceTempTable.
    ''' </summary>
    Protected Shared Async Function CreateDeleteSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
        Dim strSql As String = "CREATE TABLE [#Source] (" &
                            "[SaleProductRefundID] INT)"

        Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync
        End Using
    End Function

    Protected Shared Async Function DropSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
        Dim strSql As String = "DROP TABLE [#Source]"

        Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync
        End Using
    End Function

    Protected Shared Async Function LoadFromScalarAsync(scCommand As SqlCommand) As Task(Of Object)
        Return Await scCommand.ExecuteScalarAsync
    End Function

    Protected Shared Async Function LoadFromCommandAsync(scCommand As SqlCommand) As Task(Of DbPcsSaleProductRefund)
        Dim dcRecord As DbPcsSaleProductRefund = Nothing

        Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync
            Try
                If Await drReader.ReadAsync Then
                    dcRecord = New DbPcsSaleProductRefund(drReader)
                End If

            Finally
                drReader.Close()
            End Try
        End Using

        Return dcRecord
    End Function

    Protected Shared Async Function LoadFromCommandListAsync(scCommand As SqlCommand) As Task(Of List(Of DbPcsSaleProductRefund))
        Dim lstRecords As New List(Of DbPcsSaleProductRefund)

        Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync
            Try
                While Await drReader.ReadAsync
                    lstRecords.Add(New DbPcsSaleProductRefund(drReader))
                End While

            Finally
                drReader.Close()
            End Try
        End Using

        Return lstRecords
    End Function
#End Region
End Class
