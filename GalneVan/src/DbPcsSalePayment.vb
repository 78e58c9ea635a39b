' Maps rows of the SalesPayments table, each identified by the pair fldSaleID and fldPaymentID, to
' objects that carry a payment amount and track whether they are new or dirty. Single records are
' read through CreateSelect and the reader constructors. They are written with parameterised
' INSERT, UPDATE or DELETE commands, and the two flags decide which one runs. Lists go through a
' session temporary table #Source: it is created, the records are bulk-copied into it, then a
' MERGE or a joined DELETE runs against SalesPayments, and finally the table is dropped, so every
' step must use the same open connection and transaction in that order. Most public operations
' also have an Async twin that builds the same SQL and handles the flags the same way.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient
Imports System.Linq

''' <summary>
''' Objects from the parameterless constructor start as new, while objects built from a reader start
''' as existing and clean; the instance Save and Delete and the bulk methods all branch on those two
''' flags.
''' </summary>
Public Class DbPcsSalePayment
    Implements System.ComponentModel.INotifyPropertyChanged
    ''' <summary>
    ''' Timeout value to sql context
    ''' </summary>
    Public Const SQLTIMEOUT As Integer = 30
    ''' <summary>
    ''' Name of the extra bit column in #Source that carries each record's dirty flag; the MERGE
    ''' update branch only changes matched rows where this column is 1.
    ''' </summary>
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

    ''' <summary>
    ''' Composite key: with m_lngfldPaymentID it identifies one SalesPayments row in every WHERE
    ''' clause, MERGE ON clause and DELETE join below.
    ''' </summary>
    Private m_lngfldSaleID As Long
    Private m_lngfldPaymentID As Long
    ''' <summary>
    ''' Stored in a MONEY column; it is the only value the UPDATE command and the MERGE update
    ''' branch change.
    ''' </summary>
    Private m_decfldPaymentAmount As Decimal

    ''' <summary>
    ''' True only for objects made by the parameterless constructor, and only until a Save or bulk
    ''' merge succeeds; the reader constructors leave it False, so loaded records are updated rather
    ''' than inserted.
    ''' </summary>
    Private m_blnIsNew As Boolean
    ''' <summary>
    ''' Set only by the amount setter and cleared after a successful save; it decides whether Save
    ''' issues an UPDATE and is copied into the __MODIFIED__ column for bulk merges.
    ''' </summary>
    Private m_blnIsDirty As Boolean

    ''' <summary>
    ''' Bracket-quoted column names in the same order the positional reader constructor expects
    ''' them.
    ''' </summary>
    Public Shared ReadOnly EscapedSelectFields As String() = New String() {"[fldSaleID]", "[fldPaymentID]", "[fldPaymentAmount]"}

    Public Event PropertyChanged(ByVal sender As Object,
                                 ByVal e As System.ComponentModel.PropertyChangedEventArgs) _
        Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Public Property fldSaleID As Long
        Get
            Return m_lngfldSaleID
        End Get
        Set(ByVal value As Long)
            ' Equal values return early, so assigning the current value raises no PropertyChanged
            ' event.
            If Object.Equals(m_lngfldSaleID, value) Then Return
            m_lngfldSaleID = value
            RaisePropertyChanged("fldSaleID")
        End Set
    End Property

    Public Property fldPaymentID As Long
        Get
            Return m_lngfldPaymentID
        End Get
        Set(ByVal value As Long)
            If Object.Equals(m_lngfldPaymentID, value) Then Return
            m_lngfldPaymentID = value
            RaisePropertyChanged("fldPaymentID")
        End Set
    End Property

    Public Property fldPaymentAmount As Decimal
        Get
            Return m_decfldPaymentAmount
        End Get
        Set(ByVal value As Decimal)
            If Object.Equals(m_decfldPaymentAmount, value) Then Return
            m_decfldPaymentAmount = value
            ' Marking the record dirty here is what makes Save run an UPDATE and makes the bulk
            ' merge upload 1 in __MODIFIED__ for this record.
            m_blnIsDirty = True
            RaisePropertyChanged("fldPaymentAmount")
        End Set
    End Property

    ''' <summary>
    ''' Records created here count as not yet in the table: Save inserts them, and Delete sends
    ''' nothing for them.
    ''' </summary>
    Public Sub New()
        m_blnIsNew = True
    End Sub
    ''' <summary>
    ''' Reads by position, so it depends on the command selecting fldSaleID, fldPaymentID and
    ''' fldPaymentAmount in that order, as CreateSelect does; CType cannot convert a NULL column and
    ''' throws.
    ''' </summary>
    Protected Sub New(ByVal drReader As SqlDataReader)
        m_lngfldSaleID = CType(drReader(0), Long)
        m_lngfldPaymentID = CType(drReader(1), Long)
        m_decfldPaymentAmount = CType(drReader(2), Decimal)
    End Sub
    ''' <summary>
    ''' Ordinals based load has some performance benefits over name based load.
    ''' </summary>
    Public Sub New(ByVal drReader As SqlDataReader, ByVal oOrdinals As Ordinals)
        ' An ordinal of -1 means the column was not in the result set, so that field keeps its
        ' default of zero instead of failing.
        If oOrdinals.FieldfldSaleID > -1 Then
            m_lngfldSaleID = CType(drReader(oOrdinals.FieldfldSaleID), Long)
        End If
        If oOrdinals.FieldfldPaymentID > -1 Then
            m_lngfldPaymentID = CType(drReader(oOrdinals.FieldfldPaymentID), Long)
        End If
        If oOrdinals.FieldfldPaymentAmount > -1 Then
            m_decfldPaymentAmount = CType(drReader(oOrdinals.FieldfldPaymentAmount), Decimal)
        End If
    End Sub

    ''' <summary>
    ''' Raised by the setters only when a value really changes.
    ''' </summary>
    Protected Sub RaisePropertyChanged(ByVal strPropertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(strPropertyName))
    End Sub

    ''' <summary>
    ''' Parameter positions follow the Add order in CreateInsert: sale ID, payment ID, amount.
    ''' </summary>
    Protected Sub SetParamsInsert(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_lngfldSaleID
        scCommand.Parameters(1).Value = m_lngfldPaymentID
        scCommand.Parameters(2).Value = m_decfldPaymentAmount
    End Sub
    ''' <summary>
    ''' CreateUpdate adds its parameters in the same order, so positions 0 and 1 feed the WHERE
    ''' clause and position 2 is the new amount.
    ''' </summary>
    Protected Sub SetParamsUpdate(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_lngfldSaleID
        scCommand.Parameters(1).Value = m_lngfldPaymentID
        scCommand.Parameters(2).Value = m_decfldPaymentAmount
    End Sub
    ''' <summary>
    ''' The delete command has only the two key parameters.
    ''' </summary>
    Protected Sub SetParamsDelete(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_lngfldSaleID
        scCommand.Parameters(1).Value = m_lngfldPaymentID
    End Sub
    ''' <summary>
    ''' Fills columns by index in CreateBulkMergeTable order; index 3 is __MODIFIED__, taken from
    ''' the dirty flag so the MERGE can skip matched rows whose amount did not change.
    ''' </summary>
    Protected Sub SetRowMerge(ByVal drRow As DataRow)
        drRow(0) = m_lngfldSaleID
        drRow(1) = m_lngfldPaymentID
        drRow(2) = m_decfldPaymentAmount
        drRow(3) = m_blnIsDirty
    End Sub
    ''' <summary>
    ''' Key columns only, in CreateBulkDeleteTable order.
    ''' </summary>
    Protected Sub SetRowDelete(ByVal drRow As DataRow)
        drRow(0) = m_lngfldSaleID
        drRow(1) = m_lngfldPaymentID
    End Sub
    ''' <summary>
    ''' Runs SELECT COUNT(*) over the whole table without any filter and converts the scalar result
    ''' with CInt.
    ''' </summary>
    Public Shared Function GetCount(ByVal scConnection As SqlConnection, _
                                    Optional ByVal stTransaction As SqlTransaction = Nothing) As Integer
        Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return CInt(LoadFromScalar(scCommand))
        End Using
    End Function
    ''' <summary>
    ''' No filter and no sort, so the rows come back in whatever order the server chooses.
    ''' </summary>
    Public Shared Function LoadAll(ByVal scConnection As SqlConnection, _
                                   Optional ByVal stTransaction As SqlTransaction = Nothing) As List(Of DbPcsSalePayment)
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Returns Nothing when no row has this key pair; the key values travel as BIGINT parameters,
    ''' not as SQL text.
    ''' </summary>
    Public Shared Function LoadByID(ByVal lngfldSaleID As Long, _
                                    ByVal lngfldPaymentID As Long, _
                                    ByVal scConnection As SqlConnection, _
                                    Optional ByVal stTransaction As SqlTransaction = Nothing) As DbPcsSalePayment
        Using scCommand As SqlCommand = CreateSelect(New String() {"[fldSaleID] = @fldSaleID", "[fldPaymentID] = @fldPaymentID"}, _
                                                     New SqlParameter() {CreateParam("@fldSaleID", SqlDbType.BigInt, lngfldSaleID), _
                                                                         CreateParam("@fldPaymentID", SqlDbType.BigInt, lngfldPaymentID)}, Nothing, scConnection, stTransaction)
            Return LoadFromCommand(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Picks INSERT for a new record, UPDATE for a loaded and dirty one, and nothing for a loaded
    ''' clean one. The flags are cleared only after ExecuteNonQuery returns, so a command that
    ''' throws leaves the record in its previous state and Save can run again.
    ''' </summary>
    Public Sub Save(ByVal scConnection As SqlConnection, _
                    Optional ByVal stTransaction As SqlTransaction = Nothing)
        If m_blnIsNew Then
            Using scCommand As SqlCommand = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scCommand)
                scCommand.ExecuteNonQuery()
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
    ''' A record that was never saved has no row, so no command is sent.
    ''' </summary>
    Public Sub Delete(ByVal scConnection As SqlConnection, _
                      Optional ByVal stTransaction As SqlTransaction = Nothing)
        If Not m_blnIsNew Then
            Using scCommand As SqlCommand = CreateDelete(scConnection, stTransaction)
                SetParamsDelete(scCommand)
                scCommand.ExecuteNonQuery()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Uploads only new or dirty records, then merges them with inserts and updates allowed but
    ''' deletes off. Example: of three loaded records where one amount changed, one record is sent
    ''' and Changes reports one update. With nothing to send, #Source is still created and dropped
    ''' and all counts are zero.
    ''' </summary>
    Public Shared Function Save(ByVal lstRecords As List(Of DbPcsSalePayment), _
                                ByVal scConnection As SqlConnection, _
                                Optional ByVal stTransaction As SqlTransaction = Nothing) As Changes
        Dim llstSaves As New LinkedList(Of DbPcsSalePayment)()
        For Each oRecord As DbPcsSalePayment In lstRecords
            If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then
                llstSaves.AddLast(oRecord)
            End If
        Next
        Return BulkMerge(llstSaves.ToArray(), True, True, False, scConnection, stTransaction)
    End Function
    ''' <summary>
    ''' Uploads every record with deletes enabled: because no partition fields are passed, any
    ''' SalesPayments row whose key pair is absent from the list is deleted, so an empty list
    ''' removes every row in the table.
    ''' </summary>
    Public Shared Function Sync(ByVal lstRecords As List(Of DbPcsSalePayment), _
                                ByVal scConnection As SqlConnection, _
                                Optional ByVal stTransaction As SqlTransaction = Nothing) As Changes
        Return BulkMerge(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
    End Function
    ''' <summary>
    ''' Returns the number of table rows removed, which is smaller than the list when some key pairs
    ''' have no row.
    ''' </summary>
    Public Shared Function Delete(ByVal lstRecords As List(Of DbPcsSalePayment), _
                                  ByVal scConnection As SqlConnection, _
                                  Optional ByVal stTransaction As SqlTransaction = Nothing) As Integer
        Return BulkDelete(lstRecords.ToArray(), scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' #Source is created before the Try, so a failure there propagates at once with nothing to
    ''' drop. The records' flags are cleared only after the merge and the drop have both completed
    ''' without an exception.
    ''' </summary>
    Protected Shared Function BulkMerge(ByVal atRecords As DbPcsSalePayment(), _
                                        ByVal blnInsert As Boolean, _
                                        ByVal blnUpdate As Boolean, _
                                        ByVal blnDelete As Boolean, _
                                        ByVal scConnection As SqlConnection, _
                                        ByVal stTransaction As SqlTransaction) As Changes
        Dim oChanges As Changes
        Dim exError As Exception = Nothing
        CreateMergeSourceTempTable(scConnection, stTransaction)
        Try
            UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)
            ' Passing Nothing for partition fields makes the MERGE compare against the whole
            ' table.
            Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                oChanges = ProcessMerge(atRecords, scMerge, scConnection, stTransaction)
            End Using
        Catch ex As Exception
            exError = ex
        Finally
            ' Outside a transaction the table is dropped after success and after failure, so the
            ' same connection can create #Source again; inside a transaction it is dropped only on
            ' success and stays in place after an error.
            If exError Is Nothing OrElse stTransaction Is Nothing Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try
        If exError IsNot Nothing Then
            ' The exception captured in the Catch is rethrown here, after the cleanup has run.
            Throw exError
        End If

        ' Every uploaded record now matches its table row, so a later Save filters it out until
        ' its amount changes again.
        For Each oRecord As DbPcsSalePayment In atRecords
            oRecord.m_blnIsNew = False
            oRecord.m_blnIsDirty = False
        Next

        Return oChanges
    End Function
    ''' <summary>
    ''' Uses a two-column #Source holding only keys and a joined DELETE; the temp table is created
    ''' and dropped under the same rule as in BulkMerge.
    ''' </summary>
    Protected Shared Function BulkDelete(ByVal atRecords As DbPcsSalePayment(), _
                                         ByVal scConnection As SqlConnection, _
                                         ByVal stTransaction As SqlTransaction) As Integer
        Dim intDeleted As Integer
        Dim drRow As DataRow
        Dim exError As Exception = Nothing
        CreateDeleteSourceTempTable(scConnection, stTransaction)
        Try
            ' Rows are built in memory first and sent with one bulk copy.
            Using dtMerge As DataTable = CreateBulkDeleteTable()
                For Each oRecord As DbPcsSalePayment In atRecords
                    drRow = dtMerge.NewRow()
                    oRecord.SetRowDelete(drRow)
                    dtMerge.Rows.Add(drRow)
                Next
                ' Passing the transaction puts the bulk copy in the same transaction as the table
                ' creation, which the server requires when the connection has one open.
                Using scBulkCopy As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    scBulkCopy.DestinationTableName = "#Source"
                    For Each oColumn As DataColumn In dtMerge.Columns
                        ' Mapping each column by name makes the DataTable columns land in the
                        ' matching #Source columns regardless of their positions.
                        scBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(oColumn.ColumnName, oColumn.ColumnName))
                    Next
                    scBulkCopy.WriteToServer(dtMerge)
                End Using
            End Using
            Using scMerge As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                ' The count returned by ExecuteNonQuery is the number of SalesPayments rows
                ' removed by the join.
                intDeleted = scMerge.ExecuteNonQuery()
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

    ''' <summary>
    ''' Reads the rows the MERGE wrote into its output table, one per affected target row, and
    ''' counts each action; lowercasing makes the match independent of the letter case $action
    ''' returns. Example: rows INSERT, INSERT, UPDATE give Changes(2, 1, 0) with Total 3.
    ''' </summary>
    Protected Shared Function ProcessMerge(ByVal atRecords As DbPcsSalePayment(), _
                                           ByVal scMerge As SqlCommand, _
                                           ByVal scConnection As SqlConnection, _
                                           ByVal stTransaction As SqlTransaction) As Changes
        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer
        ' Values other than the three actions are not counted.
        Using drReader As SqlDataReader = scMerge.ExecuteReader()
            Try
                While drReader.Read()
                    Select Case CStr(drReader(0)).ToLowerInvariant()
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
    ''' __RecordIndex__ is left unmapped, so #Source fills it from its IDENTITY(0, 1) as the rows
    ''' arrive.
    ''' </summary>
    Protected Shared Sub UploadMergeRecordsToTemp(ByVal atRecords As DbPcsSalePayment(), _
                                                  ByVal scConnection As SqlConnection, _
                                                  ByVal stTransaction As SqlTransaction)
        Dim drRow As DataRow
        ' One row per record, in array order.
        Using dtMerge As DataTable = CreateBulkMergeTable()
            For Each oRecord As DbPcsSalePayment In atRecords
                drRow = dtMerge.NewRow()
                oRecord.SetRowMerge(drRow)
                dtMerge.Rows.Add(drRow)
            Next
            Using scBulkCopy As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                scBulkCopy.DestinationTableName = "#Source"
                For Each oColumn As DataColumn In dtMerge.Columns
                    scBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(oColumn.ColumnName, oColumn.ColumnName))
                Next
                scBulkCopy.WriteToServer(dtMerge)
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' #Source is a local temp table, so it is visible only to this connection's session, and a
    ''' second CREATE on the same connection fails until the first table is dropped. __MODIFIED__ is
    ''' NOT NULL, so every uploaded row must carry a value, which SetRowMerge always provides.
    ''' </summary>
    Protected Shared Sub CreateMergeSourceTempTable(ByVal scConnection As SqlConnection, _
                                                    ByVal stTransaction As SqlTransaction)
        Dim strSql As String = "CREATE TABLE [#Source] ([fldSaleID] BIGINT, [fldPaymentID] BIGINT, [fldPaymentAmount] MONEY, " & _
                               "[__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
        Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
            ' CommandTimeout is in seconds, so SQLTIMEOUT of 30 allows 30
            ' seconds.
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub
    ''' <summary>
    ''' Key columns only; it shares the #Source name with the merge table, so a bulk delete and a
    ''' bulk merge cannot overlap on one connection.
    ''' </summary>
    Protected Shared Sub CreateDeleteSourceTempTable(ByVal scConnection As SqlConnection, _
                                                     ByVal stTransaction As SqlTransaction)
        Dim strSql As String = "CREATE TABLE [#Source] ([fldSaleID] BIGINT, [fldPaymentID] BIGINT)"
        Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub
    ''' <summary>
    ''' Both bulk paths call this synchronous drop, the Async ones included.
    ''' </summary>
    Protected Shared Sub DropSourceTempTable(ByVal scConnection As SqlConnection, _
                                             ByVal stTransaction As SqlTransaction)
        Dim strSql As String = "DROP TABLE [#Source]"
        Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Column names must match #Source because the bulk copy maps by name, and their order must
    ''' match SetRowMerge because it fills by index.
    ''' </summary>
    Protected Shared Function CreateBulkMergeTable() As DataTable
        Dim dtTable As New DataTable("SalesPayments")
        dtTable.Columns.Add("fldSaleID", GetType(Long))
        dtTable.Columns.Add("fldPaymentID", GetType(Long))
        dtTable.Columns.Add("fldPaymentAmount", GetType(Decimal))
        dtTable.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        Return dtTable
    End Function
    ''' <summary>
    ''' Same naming and ordering rules as CreateBulkMergeTable, applied to SetRowDelete.
    ''' </summary>
    Protected Shared Function CreateBulkDeleteTable() As DataTable
        Dim dtTable As New DataTable("SalesPayments")
        dtTable.Columns.Add("fldSaleID", GetType(Long))
        dtTable.Columns.Add("fldPaymentID", GetType(Long))
        Return dtTable
    End Function

    Protected Shared Function LoadFromScalar(ByVal scCommand As SqlCommand) As Object
        Return scCommand.ExecuteScalar()
    End Function

    ''' <summary>
    ''' Builds a record from the first row only and ignores any further rows; returns Nothing when
    ''' the result is empty.
    ''' </summary>
    Protected Shared Function LoadFromCommand(ByVal scCommand As SqlCommand) As DbPcsSalePayment
        Dim oRecord As DbPcsSalePayment = Nothing
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                If drReader.Read() Then
                    oRecord = New DbPcsSalePayment(drReader)
                End If
            Finally
                drReader.Close()
            End Try
        End Using
        Return oRecord
    End Function

    ''' <summary>
    ''' Uses the positional constructor for each row, so the command must select the three columns
    ''' in CreateSelect order; an empty result gives an empty list, not Nothing.
    ''' </summary>
    Protected Shared Function LoadFromCommandList(ByVal scCommand As SqlCommand) As List(Of DbPcsSalePayment)
        Dim lstRecords As New List(Of DbPcsSalePayment)()
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                While drReader.Read()
                    lstRecords.Add(New DbPcsSalePayment(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using
        Return lstRecords
    End Function

    ''' <summary>
    ''' The type is set explicitly, so the server sees BIGINT even when the value is boxed as a
    ''' Long.
    ''' </summary>
    Protected Shared Function CreateParam(ByVal strName As String, _
                                          ByVal sdtType As SqlDbType, _
                                          ByVal objValue As Object) As SqlParameter
        Return New SqlParameter(strName, sdtType) With {.Value = objValue}
    End Function


    ''' <summary>
    ''' Builds its WHERE clause the same way CreateSelect does, and adds parameters only when some
    ''' are given.
    ''' </summary>
    Protected Shared Function CreateCount(ByVal astrWhere As String(), _
                                          ByVal aspParams As SqlParameter(), _
                                          ByVal scConnection As SqlConnection, _
                                          ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim scCommand As SqlCommand
        Dim strSql As String = "SELECT COUNT(*)" & vbNewLine & "FROM [SalesPayments]"
        If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then
            strSql &= vbNewLine & "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")"
        End If
        scCommand = New SqlCommand(strSql, scConnection, stTransaction)
        scCommand.CommandTimeout = SQLTIMEOUT
        If Not (aspParams Is Nothing) AndAlso aspParams.Length > 0 Then
            scCommand.Parameters.AddRange(aspParams)
        End If
        Return scCommand
    End Function
    ''' <summary>
    ''' Passes -1 as the limit, which means no TOP clause.
    ''' </summary>
    Protected Shared Function CreateSelect(ByVal astrWhere As String(), _
                                           ByVal aspParams As SqlParameter(), _
                                           ByVal astrSort As String(), _
                                           ByVal scConnection As SqlConnection, _
                                           ByVal stTransaction As SqlTransaction) As SqlCommand
        Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)
    End Function
    Protected Shared Function CreateSelect(ByVal astrWhere As String(), _
                                           ByVal aspParams As SqlParameter(), _
                                           ByVal astrSort As String(), _
                                           ByVal intLimit As Integer, _
                                           ByVal scConnection As SqlConnection, _
                                           ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim scCommand As SqlCommand
        Dim strSql As String
        ' Any negative limit omits TOP; zero or more adds it, so 5 produces SELECT TOP (5) and 0
        ' returns no rows.
        If intLimit < 0 Then
            strSql = "SELECT "
        Else
            strSql = "SELECT TOP (" & CStr(intLimit) & ") "
        End If
        strSql &= "[fldSaleID], [fldPaymentID], [fldPaymentAmount]" & vbNewLine & "FROM [SalesPayments]"
        ' Each condition is wrapped in parentheses and joined with AND, so {"a = 1", "b = 2"}
        ' becomes WHERE (a = 1) AND (b = 2) across two lines. Conditions are inserted as raw SQL
        ' text, so values go through aspParams as LoadByID does.
        If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then
            strSql &= vbNewLine & "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")"
        End If
        If astrSort IsNot Nothing AndAlso astrSort.Length > 0 Then
            ' Sort terms are joined with commas exactly as given, without quoting.
            strSql &= vbNewLine & "ORDER BY " & String.Join(", ", astrSort)
        End If
        scCommand = New SqlCommand(strSql, scConnection, stTransaction)
        scCommand.CommandTimeout = SQLTIMEOUT
        If Not (aspParams Is Nothing) AndAlso aspParams.Length > 0 Then
            scCommand.Parameters.AddRange(aspParams)
        End If
        Return scCommand
    End Function
    ''' <summary>
    ''' The parameter names match the VALUES list, and their positions match SetParamsInsert.
    ''' </summary>
    Protected Shared Function CreateInsert(ByVal scConnection As SqlConnection, _
                                           ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim scCommand As SqlCommand
        Dim strSql As String = "INSERT INTO [SalesPayments] ([fldSaleID], [fldPaymentID], [fldPaymentAmount])" & vbNewLine & _
                                "VALUES (@fldSaleID, @fldPaymentID, @fldPaymentAmount)"
        scCommand = New SqlCommand(strSql, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@fldSaleID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldPaymentID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldPaymentAmount", SqlDbType.Money)

        Return scCommand
    End Function

    ''' <summary>
    ''' Only the amount is changed; the key pair locates the row, so zero rows are affected when it
    ''' does not exist.
    ''' </summary>
    Protected Shared Function CreateUpdate(ByVal scConnection As SqlConnection, _
                                           ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim scCommand As SqlCommand
        Dim strSql As String = "UPDATE [SalesPayments]" & vbNewLine & _
                                "SET [fldPaymentAmount] = @fldPaymentAmount" & vbNewLine & _
                                "WHERE ([fldSaleID] = @fldSaleID) And ([fldPaymentID] = @fldPaymentID)"
        scCommand = New SqlCommand(strSql, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@fldSaleID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldPaymentID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldPaymentAmount", SqlDbType.Money)
        Return scCommand
    End Function

    ''' <summary>
    ''' Removes at most the one row with this key pair.
    ''' </summary>
    Protected Shared Function CreateDelete(ByVal scConnection As SqlConnection, _
                                           ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim scCommand As SqlCommand
        Dim strSql As String = "DELETE FROM [SalesPayments]" & vbNewLine & _
                                "WHERE ([fldSaleID] = @fldSaleID) And ([fldPaymentID] = @fldPaymentID)"
        scCommand = New SqlCommand(strSql, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@fldSaleID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@fldPaymentID", SqlDbType.BigInt)
        Return scCommand
    End Function

    ''' <summary>
    ''' Builds one batch: declare a table variable, MERGE #Source into SalesPayments, capture each
    ''' action with its source row index, then select the captured rows for ProcessMerge to count.
    ''' </summary>
    Protected Shared Function CreateBulkMerge(ByVal blnInsert As Boolean, _
                                              ByVal blnUpdate As Boolean, _
                                              ByVal blnDelete As Boolean, _
                                              ByVal astrPartitionFields As String(), _
                                              ByVal scConnection As SqlConnection, _
                                              ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim scCommand As SqlCommand
        Dim strSql As String
        ' The ON clause treats two NULLs as equal for each key column, so a NULL key in #Source
        ' matches a NULL key in the table instead of never matching.
        strSql = "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbNewLine & _
                "MERGE INTO [SalesPayments] AS d" & vbNewLine & _
                "USING [#Source] AS s" & vbNewLine & _
                "ON (((d.[fldSaleID] IS NOT NULL AND s.[fldSaleID] IS NOT NULL AND d.[fldSaleID] = s.[fldSaleID]) OR (d.[fldSaleID] IS NULL AND s.[fldSaleID] IS NULL))) " & _
                "AND (((d.[fldPaymentID] IS NOT NULL AND s.[fldPaymentID] IS NOT NULL AND d.[fldPaymentID] = s.[fldPaymentID]) OR (d.[fldPaymentID] IS NULL AND s.[fldPaymentID] IS NULL)))" & vbNewLine
        ' Partition fields narrow the match to rows whose named columns are equal in both tables.
        If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
            strSql &= "AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField) "d." & EscapeSqlName(strField) & " = s." & EscapeSqlName(strField)).ToArray()) & ")" & vbNewLine
        End If
        ' Inserts the source rows whose key pair is absent from the table.
        If blnInsert Then
            strSql &= "WHEN NOT MATCHED BY TARGET" & vbNewLine
            strSql &= "    THEN INSERT ([fldSaleID], [fldPaymentID], [fldPaymentAmount])" & vbNewLine
            strSql &= "    VALUES (s.[fldSaleID], s.[fldPaymentID], s.[fldPaymentAmount])" & vbNewLine
        End If
        ' Without partition fields this deletes every table row absent from #Source. With them it
        ' deletes only rows whose partition columns equal same-named parameters, which must be
        ' added to the command before it runs.
        If blnDelete Then
            If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
                strSql &= "WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField) "d." & EscapeSqlName(strField) & " = @" & strField).ToArray()) & ")" & vbNewLine
            Else
                strSql &= "WHEN NOT MATCHED BY SOURCE" & vbNewLine
            End If
            strSql &= "    THEN DELETE" & vbNewLine
        End If
        ' Matched rows are updated only when the uploaded __MODIFIED__ bit is 1, so clean records
        ' count nothing. Two dirty records with the same key pair would make SQL Server reject the
        ' MERGE for updating one target row twice.
        If blnUpdate Then
            strSql &= "WHEN MATCHED AND " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & vbNewLine
            strSql &= "    THEN UPDATE SET d.[fldPaymentAmount] = s.[fldPaymentAmount]" & vbNewLine
        End If
        ' The semicolon ends the MERGE statement, which SQL Server requires, and $action yields
        ' the action taken for each output row.
        strSql &= "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbNewLine
        strSql &= "SELECT * FROM @Output"
        scCommand = New SqlCommand(strSql, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        Return scCommand
    End Function
    ''' <summary>
    ''' Deletes the table rows whose key pair appears in #Source, again treating two NULLs as equal.
    ''' </summary>
    Protected Shared Function CreateBulkDelete(ByVal scConnection As SqlConnection, _
                                               ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim scCommand As SqlCommand
        Dim strSql As String
        strSql = "DELETE d" & vbNewLine & _
                "FROM [SalesPayments] d" & vbNewLine & _
                "INNER JOIN [#Source] s ON (((d.[fldSaleID] IS NOT NULL AND s.[fldSaleID] IS NOT NULL AND d.[fldSaleID] = s.[fldSaleID]) OR (d.[fldSaleID] IS NULL AND s.[fldSaleID] IS NULL))) And (((d.[fldPaymentID] IS NOT NULL AND s.[fldPaymentID] IS NOT NULL AND d.[fldPaymentID] = s.[fldPaymentID]) OR (d.[fldPaymentID] IS NULL AND s.[fldPaymentID] IS NULL)))"

        scCommand = New SqlCommand(strSql, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        Return scCommand
    End Function
    ''' <summary>
    ''' Doubles any closing bracket, so a name like a]b becomes [a]]b].
    ''' </summary>
    Protected Shared Function EscapeSqlName(ByVal strName As String) As String
        Return "[" & strName.Replace("]", "]]") & "]"
    End Function
    ''' <summary>
    ''' Filters on the sale ID only, so it returns every payment row for that sale, possibly none.
    ''' </summary>
    Public Shared Function LoadAllBySaleID(ByVal lngSaleID As Long, _
                                 ByVal scConnection As SqlConnection, _
                                 Optional ByVal stTransaction As SqlTransaction = Nothing) As List(Of DbPcsSalePayment)

        Using scCommand As SqlCommand = CreateSelect(New String() {"[fldSaleID] = @fldSaleID"}, New SqlParameter() {CreateParam("@fldSaleID", SqlDbType.BigInt, lngSaleID)}, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using

    End Function

    ''' <summary>
    ''' Column positions of the three fields in one reader, found once so that many rows can then be
    ''' read by position.
    ''' </summary>
    Public NotInheritable Class Ordinals
        Public FieldfldSaleID As Integer
        Public FieldfldPaymentID As Integer
        Public FieldfldPaymentAmount As Integer



        ''' <summary>
        ''' Names are compared in lower case, so matching ignores letter case. A missing column
        ''' gives -1 from IndexOf, which the reader constructor skips. With the prefix p_ it looks
        ''' for p_fldsaleid; if two columns share a name, the first position wins.
        ''' </summary>
        Public Sub New(ByVal drReader As SqlDataReader, Optional ByVal strFieldPrefix As String = Nothing)

            Dim lstFields As New List(Of String)
            For intIndex As Integer = 0 To drReader.FieldCount - 1
                lstFields.Add(drReader.GetName(intIndex).ToLower())
            Next

            FieldfldSaleID = lstFields.IndexOf(((If(strFieldPrefix, String.Empty)) & "fldSaleID").ToLower())
            FieldfldPaymentID = lstFields.IndexOf(((If(strFieldPrefix, String.Empty)) & "fldPaymentID").ToLower())
            FieldfldPaymentAmount = lstFields.IndexOf(((If(strFieldPrefix, String.Empty)) & "fldPaymentAmount").ToLower())

        End Sub
    End Class

    ''' <summary>
    ''' Tallies of the MERGE actions returned by the bulk save and sync methods.
    ''' </summary>
    Public Structure Changes
        Public Total As Integer
        Public Inserted As Integer
        Public Updated As Integer
        Public Deleted As Integer

        Public Sub New(ByVal intInserted As Integer, ByVal intUpdated As Integer, ByVal intDeleted As Integer)
            ' Total is the plain sum: 2 inserted, 1 updated and 0 deleted give 3.
            Total = intInserted + intUpdated + intDeleted
            Inserted = intInserted
            Updated = intUpdated
            Deleted = intDeleted
        End Sub
    End Structure




    ''' <summary>
    ''' Same query and CInt conversion as GetCount, but awaited.
    ''' </summary>
    Public Shared Async Function GetCountAsync(ByVal scConnection As SqlConnection, _
                                    Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return CInt(Await LoadFromScalarAsync(scCommand))
        End Using
    End Function
    ''' <summary>
    ''' No filter or sort, as in LoadAll.
    ''' </summary>
    Public Shared Async Function LoadAllAsync(ByVal scConnection As SqlConnection, _
                                   Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of List(Of DbPcsSalePayment))
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return Await LoadFromCommandListAsync(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Returns Nothing when no row has this key pair.
    ''' </summary>
    Public Shared Async Function LoadByIDAsync(ByVal lngfldSaleID As Long, _
                                    ByVal lngfldPaymentID As Long, _
                                    ByVal scConnection As SqlConnection, _
                                    Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of DbPcsSalePayment)
        Using scCommand As SqlCommand = CreateSelect(New String() {"[fldSaleID] = @fldSaleID", "[fldPaymentID] = @fldPaymentID"}, _
                                                     New SqlParameter() {CreateParam("@fldSaleID", SqlDbType.BigInt, lngfldSaleID), _
                                                                         CreateParam("@fldPaymentID", SqlDbType.BigInt, lngfldPaymentID)}, Nothing, scConnection, stTransaction)
            Return Await LoadFromCommandAsync(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Same branch rules as Save; the flags clear only after the awaited command completes, so an
    ''' exception leaves them unchanged.
    ''' </summary>
    Public Async Function SaveAsync(ByVal scConnection As SqlConnection, _
                    Optional ByVal stTransaction As SqlTransaction = Nothing) As Task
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
    ''' Sends nothing for a record that was never saved.
    ''' </summary>
    Public Async Function DeleteAsync(ByVal scConnection As SqlConnection, _
                      Optional ByVal stTransaction As SqlTransaction = Nothing) As Task
        If Not m_blnIsNew Then
            Using scCommand As SqlCommand = CreateDelete(scConnection, stTransaction)
                SetParamsDelete(scCommand)
                Await scCommand.ExecuteNonQueryAsync()
            End Using
        End If
    End Function

    ''' <summary>
    ''' Filters new or dirty records before merging, the same way the synchronous Save does.
    ''' </summary>
    Public Shared Async Function SaveAsync(ByVal lstRecords As List(Of DbPcsSalePayment), _
                                ByVal scConnection As SqlConnection, _
                                Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
        Dim llstSaves As New LinkedList(Of DbPcsSalePayment)()
        For Each oRecord As DbPcsSalePayment In lstRecords
            If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then
                llstSaves.AddLast(oRecord)
            End If
        Next
        Return Await BulkMergeAsync(llstSaves.ToArray(), True, True, False, scConnection, stTransaction)
    End Function
    ''' <summary>
    ''' Same whole-table delete rule as Sync: table rows missing from the list are removed.
    ''' </summary>
    Public Shared Async Function SyncAsync(ByVal lstRecords As List(Of DbPcsSalePayment), _
                                ByVal scConnection As SqlConnection, _
                                Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
        Return Await BulkMergeAsync(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
    End Function
    ''' <summary>
    ''' Returns the number of table rows actually removed.
    ''' </summary>
    Public Shared Async Function DeleteAsync(ByVal lstRecords As List(Of DbPcsSalePayment), _
                                  ByVal scConnection As SqlConnection, _
                                  Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        Return Await BulkDeleteAsync(lstRecords.ToArray(), scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Creation, upload and merge are awaited, while the drop in Finally runs synchronously on the
    ''' same connection.
    ''' </summary>
    Protected Shared Async Function BulkMergeAsync(ByVal atRecords As DbPcsSalePayment(), _
                                        ByVal blnInsert As Boolean, _
                                        ByVal blnUpdate As Boolean, _
                                        ByVal blnDelete As Boolean, _
                                        ByVal scConnection As SqlConnection, _
                                        ByVal stTransaction As SqlTransaction) As Task(Of Changes)
        Dim exError As Exception = Nothing
        Dim oChanges As Changes
        Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)
        Try
            Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)
            Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                oChanges = Await ProcessMergeAsync(atRecords, scMerge, scConnection, stTransaction)
            End Using
        Catch ex As Exception
            exError = ex
        Finally
            ' Same drop rule as BulkMerge: always dropped outside a transaction, and inside one
            ' only after success.
            If exError Is Nothing OrElse stTransaction Is Nothing Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try
        If exError IsNot Nothing Then
            Throw exError
        End If

        ' Flags are cleared only after the merge and the drop both succeed.
        For Each oRecord As DbPcsSalePayment In atRecords
            oRecord.m_blnIsNew = False
            oRecord.m_blnIsDirty = False
        Next

        Return oChanges
    End Function
    ''' <summary>
    ''' Same key-only upload and joined DELETE as BulkDelete, with the bulk copy and the delete
    ''' awaited.
    ''' </summary>
    Protected Shared Async Function BulkDeleteAsync(ByVal atRecords As DbPcsSalePayment(), _
                                         ByVal scConnection As SqlConnection, _
                                         ByVal stTransaction As SqlTransaction) As Task(Of Integer)
        Dim drRow As DataRow
        Dim exError As Exception = Nothing
        Dim intDeleted As Integer
        Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)
        Try
            Using dtMerge As DataTable = CreateBulkDeleteTable()
                For Each oRecord As DbPcsSalePayment In atRecords
                    drRow = dtMerge.NewRow()
                    oRecord.SetRowDelete(drRow)
                    dtMerge.Rows.Add(drRow)
                Next
                Using scBulkCopy As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    scBulkCopy.DestinationTableName = "#Source"
                    For Each oColumn As DataColumn In dtMerge.Columns
                        scBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(oColumn.ColumnName, oColumn.ColumnName))
                    Next
                    Await scBulkCopy.WriteToServerAsync(dtMerge)
                End Using
            End Using
            Using scMerge As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                intDeleted = Await scMerge.ExecuteNonQueryAsync()
            End Using
        Catch ex As Exception
            exError = ex
        Finally
            ' The table stays in place after an error inside a transaction, as in BulkDelete.
            If exError Is Nothing OrElse stTransaction Is Nothing Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try
        If exError IsNot Nothing Then
            Throw exError
        End If
        Return intDeleted
    End Function

    ''' <summary>
    ''' Counts actions like ProcessMerge, but reads the output rows asynchronously.
    ''' </summary>
    Protected Shared Async Function ProcessMergeAsync(ByVal atRecords As DbPcsSalePayment(), _
                                           ByVal scMerge As SqlCommand, _
                                           ByVal scConnection As SqlConnection, _
                                           ByVal stTransaction As SqlTransaction) As Task(Of Changes)
        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer
        Using drReader As SqlDataReader = Await scMerge.ExecuteReaderAsync()
            Try
                While Await drReader.ReadAsync()
                    Select Case CStr(drReader(0)).ToLowerInvariant()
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
    ''' Same row building as UploadMergeRecordsToTemp; only the bulk copy write is awaited.
    ''' </summary>
    Protected Shared Async Function UploadMergeRecordsToTempAsync(ByVal atRecords As DbPcsSalePayment(), _
                                                  ByVal scConnection As SqlConnection, _
                                                  ByVal stTransaction As SqlTransaction) As Task
        Dim drRow As DataRow
        Using dtMerge As DataTable = CreateBulkMergeTable()
            For Each oRecord As DbPcsSalePayment In atRecords
                drRow = dtMerge.NewRow()
                oRecord.SetRowMerge(drRow)
                dtMerge.Rows.Add(drRow)
            Next
            Using scBulkCopy As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                scBulkCopy.DestinationTableName = "#Source"
                For Each oColumn As DataColumn In dtMerge.Columns
                    scBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(oColumn.ColumnName, oColumn.ColumnName))
                Next
                Await scBulkCopy.WriteToServerAsync(dtMerge)
            End Using
        End Using
    End Function
    ''' <summary>
    ''' The layout must stay identical to CreateMergeSourceTempTable, because both receive the same
    ''' DataTable columns by name.
    ''' </summary>
    Protected Shared Async Function CreateMergeSourceTempTableAsync(ByVal scConnection As SqlConnection, _
                                                    ByVal stTransaction As SqlTransaction) As Task
        Dim strSql As String = "CREATE TABLE [#Source] ([fldSaleID] BIGINT, [fldPaymentID] BIGINT, [fldPaymentAmount] MONEY, " & _
                               "[__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
        Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function
    ''' <summary>
    ''' Key-only layout, the same as CreateDeleteSourceTempTable.
    ''' </summary>
    Protected Shared Async Function CreateDeleteSourceTempTableAsync(ByVal scConnection As SqlConnection, _
                                                     ByVal stTransaction As SqlTransaction) As Task
        Dim strSql As String = "CREATE TABLE [#Source] ([fldSaleID] BIGINT, [fldPaymentID] BIGINT)"
        Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function
    Protected Shared Async Function DropSourceTempTableAsync(ByVal scConnection As SqlConnection, _
                                             ByVal stTransaction As SqlTransaction) As Task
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
    ''' First row only; returns Nothing on an empty result.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandAsync(ByVal scCommand As SqlCommand) As Task(Of DbPcsSalePayment)
        Dim oRecord As DbPcsSalePayment = Nothing
        Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync()
            Try
                If Await drReader.ReadAsync() Then
                    oRecord = New DbPcsSalePayment(drReader)
                End If
            Finally
                drReader.Close()
            End Try
        End Using
        Return oRecord
    End Function

    ''' <summary>
    ''' Uses the positional constructor, so the column order must match CreateSelect.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandListAsync(ByVal scCommand As SqlCommand) As Task(Of List(Of DbPcsSalePayment))
        Dim lstRecords As New List(Of DbPcsSalePayment)()
        Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync()
            Try
                While Await drReader.ReadAsync()
                    lstRecords.Add(New DbPcsSalePayment(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using
        Return lstRecords
    End Function


End Class
