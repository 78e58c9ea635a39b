' Maps rows of the PosMarkdownBarcodes table (an integer ID, a barcode string, a decimal amount
' and an enabled flag) to change-tracking objects, and moves them between SQL Server and memory.
' Single records are read through CreateSelect and the reader constructors. Save and Delete write
' them, picking INSERT or UPDATE from the m_blnIsNew and m_blnIsDirty flags and binding values to
' command parameters by position. Bulk writes stage records in a session temp table named #Source
' with SqlBulkCopy, run one MERGE or one DELETE join against it, copy server-generated IDs back by
' row index, and then drop the table. Each public synchronous entry point has an Async twin that
' makes the same calls in the same order.
Imports System.Data.SqlClient
Imports System.ComponentModel

''' <summary>
''' Implements INotifyPropertyChanged so that bound consumers see each value change made through the
''' property setters, including IDs written back after inserts.
''' </summary>
Public Class DbPcsPosMarkdownBarcode
    Implements INotifyPropertyChanged

    'Begin member variable declarations
	Private m_intID As Integer
	Private m_strBarcode As String
	Private m_decAmount As Decimal
	Private m_blnEnabled As Boolean
	''' <summary>
	''' True only for objects made with the parameterless constructor. Both reader constructors
	''' leave it False, so Save sends an INSERT only for records that did not come from the
	''' database.
	''' </summary>
	Private m_blnIsNew As Boolean
	''' <summary>
	''' Set by the Barcode, Amount and Enabled setters when a value really changes. Save uses it to
	''' skip unchanged existing rows, and the bulk merge uploads it as __MODIFIED__ so that the
	''' MERGE updates only flagged rows.
	''' </summary>
	Private m_blnIsDirty As Boolean
    'End member variable declarations

    'Begin property declarations
Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
	''' <summary>
	''' Unlike the other three setters, this one does not mark the record dirty. Save and
	''' ProcessMerge write server keys back through it, so an insert raises PropertyChanged for ID.
	''' </summary>
	Public Property ID As Integer
		Get
			Return m_intID
		End Get
		Set(value As Integer)
		' Object.Equals compares the boxed values, so assigning the value already held (for
		' example 5 to an ID of 5) raises no event.
		If Not Object.Equals(m_intID, value) Then
			m_intID = value
			RaisePropertyChanged("ID")
		End If
		End Set
	End Property
	Public Property Barcode As String
		Get
			Return m_strBarcode
		End Get
		Set(value As String)
		' For strings this is an ordinal comparison, so assigning an equal string neither sets the
		' dirty flag nor raises an event, while a change in letter case does both.
		If Not Object.Equals(m_strBarcode, value) Then
			m_strBarcode = value
            ' The record is marked dirty before the event is raised, so a handler that reads the
            ' state already sees the pending change.
            m_blnIsDirty = True
			RaisePropertyChanged("Barcode")
		End If
		End Set
	End Property
	Public Property Amount As Decimal
		Get
			Return m_decAmount
		End Get
		Set(value As Decimal)
		If Not Object.Equals(m_decAmount, value) Then
			m_decAmount = value
            m_blnIsDirty = True
			RaisePropertyChanged("Amount")
		End If
		End Set
	End Property
	Public Property Enabled As Boolean
		Get
			Return m_blnEnabled
		End Get
		Set(value As Boolean)
		If Not Object.Equals(m_blnEnabled, value) Then
			m_blnEnabled = value
            m_blnIsDirty = True
			RaisePropertyChanged("Enabled")
		End If
		End Set
	End Property
    'End property declarations

    Public Sub New()
        ' Only this constructor marks a record as new. ID stays 0 until the INSERT returns the
        ' generated key.
        m_blnIsNew = True
    End Sub

	'Begin Generated Constructor
	Protected Sub New(ByVal drReader As SqlDataReader)
		' Reads by fixed position, so the reader's columns must come in the order CreateSelect
		' emits: ID, Barcode, Amount, Enabled. Each value is converted implicitly to the field's
		' type.
		m_intID = drReader(0)
		m_strBarcode = drReader(1)
		m_decAmount = drReader(2)
		m_blnEnabled = drReader(3)
	End Sub

    ''' <summary>
    ''' Constructor using an Ordinals class for improved performance when reading multiple records.
    ''' </summary>
    ''' <param name="drReader">The DataReader to populate the record from</param>
    ''' <param name="oOrdinals">An Ordinals class with the ordinals pre-populated</param>
    Public Sub New(ByVal drReader As SqlDataReader, ByVal oOrdinals As Ordinals)
        ' Each field is read only when its ordinal was found (-1 means absent). A reader without
        ' an Amount column therefore leaves m_decAmount at 0D. m_blnIsNew stays False, so the
        ' record counts as an existing row.
        If oOrdinals.FieldID > -1 Then m_intID = drReader(oOrdinals.FieldID)
        If oOrdinals.FieldBarcode > -1 Then m_strBarcode = drReader(oOrdinals.FieldBarcode)
        If oOrdinals.FieldAmount > -1 Then m_decAmount = drReader(oOrdinals.FieldAmount)
        If oOrdinals.FieldEnabled > -1 Then m_blnEnabled = drReader(oOrdinals.FieldEnabled)
    End Sub
	'End Generated Constructor

    ''' <summary>
    ''' Raise a PropertyChanged event
    ''' </summary>
    ''' <param name="strPropertyName">Name of the property to raise the event for</param>
    Protected Sub RaisePropertyChanged(ByVal strPropertyName As String)
        ' The event is raised synchronously on the calling thread, with the property name each
        ' setter passes.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))
    End Sub

	'Begin Generated Methods
	Protected Sub SetParamsInsert(ByVal scCommand As SqlCommand)
		' Positions 0 to 2 follow the Add order in CreateInsert (@Barcode, @Amount, @Enabled), so
		' reordering either side binds values to the wrong columns. ID is left out because the
		' server generates it.
		scCommand.Parameters(0).Value = m_strBarcode
		scCommand.Parameters(1).Value = m_decAmount
		scCommand.Parameters(2).Value = m_blnEnabled

	End Sub

	Protected Sub SetParamsUpdate(ByVal scCommand As SqlCommand)
		' CreateUpdate adds @ID first, so the key sits at position 0 and the three data values at
		' positions 1 to 3.
		scCommand.Parameters(0).Value = m_intID
		scCommand.Parameters(1).Value = m_strBarcode
		scCommand.Parameters(2).Value = m_decAmount
		scCommand.Parameters(3).Value = m_blnEnabled
	End Sub

	Protected Sub SetParamsDelete(ByVal scCommand As SqlCommand)
		' CreateDelete has a single parameter, @ID, at position 0.
		scCommand.Parameters(0).Value = m_intID
	End Sub

    Protected Sub SetRowMerge(ByVal drRow As DataRow)
        ' Cell positions follow the column order of CreateBulkMergeTable. The dirty flag goes
        ' last, into the __MODIFIED__ column that the MERGE tests before updating.
        drRow(0) = m_intID
        drRow(1) = m_strBarcode
        drRow(2) = m_decAmount
        drRow(3) = m_blnEnabled
        drRow(4) = m_blnIsDirty
    End Sub

    Protected Sub SetRowDelete(ByVal drRow As DataRow)
        ' The bulk delete joins on the key alone, so only ID is copied into the single-column row.
        drRow(0) = m_intID
    End Sub
	'End Generated Methods

    'Command timeout in seconds
    Public Const SQLTIMEOUT As Integer = 30

    ''' <summary>
    ''' Bracket-escaped column names in the same order as the CreateSelect column list and the
    ''' positional reader constructor.
    ''' </summary>
    Public Shared ReadOnly EscapedSelectFields As String() = New String() {"[ID]", "[Barcode]", "[Amount]", "[Enabled]"}

    ''' <summary>
    ''' Must match both the #Source column and the DataTable column of the same name, because
    ''' SqlBulkCopy maps columns by name and the MERGE update branch tests this column.
    ''' </summary>
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

    'Select Methods
	Public Shared Function GetCount(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Integer
		' Counts the whole table, since no filter is passed. ExecuteScalar returns an Object,
		' which is converted implicitly to Integer on return.
		Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
			Return LoadFromScalar(scCommand)
		End Using
	End Function
	Public Shared Function LoadAll(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As List(Of DbPcsPosMarkdownBarcode)
		' With no WHERE or ORDER BY, every row is loaded, in whatever order the server returns
		' them.
		Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
			Return LoadFromCommandList(scCommand)
		End Using
	End Function
	Public Shared Function LoadByID( intID As Integer, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As DbPcsPosMarkdownBarcode
		' The filter text holds only the parameter name; the value travels separately in @ID,
		' built just below.
		Dim strWhere As String() = New String() {"[ID] = @ID"}
		Dim aspParams As SqlParameter() = New SqlParameter() { _
			CreateParam("@ID", SqlDbType.Int, intID)}
		Using scCommand As SqlCommand = CreateSelect(strWhere, aspParams, Nothing, scConnection, stTransaction)
			' Returns Nothing when no row has this ID.
			Return LoadFromCommand(scCommand)
		End Using
	End Function

	'Save method
    Public Sub Save(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)
		' A new record is inserted whatever its dirty flag. An existing dirty record is updated.
		' An existing clean record sends nothing.
		If m_blnIsNew Then
			Using scCommand As SqlCommand = CreateInsert(scConnection, stTransaction)
				SetParamsInsert(scCommand)
				' The batch built by CreateInsert ends with SELECT * FROM @Output, so the reader
				' yields one row whose only column is the new ID.
				Using drReader As SqlDataReader = scCommand.ExecuteReader
					Try
						If drReader.Read Then
							' Assigned through the property, so PropertyChanged("ID") fires for
							' the new key.
							Me.ID = drReader(0)
						End If
					Finally
						drReader.Close()
					End Try
				End Using
				' The flags are cleared only after the insert and the read finished without an
				' exception. If the insert throws, the record stays new and Save can be called
				' again.
				m_blnIsNew = False
                m_blnIsDirty = False
			End Using
		ElseIf m_blnIsDirty Then
			Using scCommand As SqlCommand = CreateUpdate(scConnection, stTransaction)
				SetParamsUpdate(scCommand)
				' The affected-row count is not checked, so an UPDATE that matched no row still
				' clears the flags below.
				scCommand.ExecuteNonQuery()
				m_blnIsNew = False
                m_blnIsDirty = False
			End Using
		End If
	End Sub

	'Delete method
    Public Sub Delete(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)
		' A record that was never inserted has no row to remove, so nothing is sent to the server.
		If Not m_blnIsNew Then
			Using scCommand As SqlCommand = CreateDelete(scConnection, stTransaction)
				SetParamsDelete(scCommand)
				scCommand.ExecuteNonQuery()
			End Using
		End If
	End Sub

#Region "Bulk Operations"

    ''' <summary>
    ''' Only new or dirty records are sent, with insert and update on and delete off. An empty
    ''' selection still creates and drops #Source and returns a Changes with every count at 0.
    ''' </summary>
    Public Shared Function Save(ByVal lstRecords As List(Of DbPcsPosMarkdownBarcode), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Changes
        Dim lstChanged As New LinkedList(Of DbPcsPosMarkdownBarcode)
        For Each record In lstRecords
            ' Code inside the class can read the private flags of other instances directly.
            If record.m_blnIsNew OrElse record.m_blnIsDirty Then
                lstChanged.AddLast(record)
            End If
        Next
        Return BulkMerge(lstChanged.ToArray, True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' With delete on, the MERGE removes every table row whose ID is not in lstRecords. For
    ''' example, with table IDs 1, 2 and 3 and a list holding 1 and 3, row 2 is deleted and Deleted
    ''' is 1. An empty list therefore removes every row.
    ''' </summary>
    Public Shared Function Sync(ByVal lstRecords As List(Of DbPcsPosMarkdownBarcode), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Changes
        Return BulkMerge(lstRecords.ToArray, True, True, True, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Returns the number of table rows the join delete removed; IDs in the list that match no row
    ''' add nothing.
    ''' </summary>
    Public Shared Function Delete(ByVal lstRecords As List(Of DbPcsPosMarkdownBarcode), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Integer
        Return BulkDelete(lstRecords.ToArray, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Steps run in this order: create #Source, bulk-copy the records, run the MERGE, read its
    ''' output, drop #Source, then reset the flags. #Source is a local temp table bound to the
    ''' session, so every step must use the same open connection and transaction.
    ''' </summary>
    Protected Shared Function BulkMerge(ByVal atRecords As DbPcsPosMarkdownBarcode(), ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Changes
        Dim exError As Exception = Nothing

        'Create the temp table
        CreateMergeSourceTempTable(scConnection, stTransaction)

        ' Starts as a Changes with every count at 0, which is what the caller receives if
        ' ProcessMerge reads no output rows.
        Dim sqlMerge As New Changes
        Try
            'Upload the records to the temp table
            UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)

            ' No partition fields are passed, so the ON clause compares IDs only.
            Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                sqlMerge = ProcessMerge(atRecords, scMerge, scConnection, stTransaction)
            End Using
        Catch ex As Exception
            ' The error is held rather than thrown at once, so that Finally can decide about the
            ' temp table before it is rethrown.
            exError = ex
        Finally
            ' The drop runs after success, or after a failure when no transaction was passed. When
            ' a transaction was passed and the work failed, the drop is skipped and #Source
            ' remains on the connection.
            If exError Is Nothing OrElse stTransaction Is Nothing Then
                'Drop the temp table we no longer need it
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try
        If exError IsNot Nothing Then
            ' Rethrown only after cleanup. The flag reset below is then skipped, so every record
            ' keeps its pending new or dirty state.
            Throw exError
        End If

        'Reset the state of the records
        For Each record As DbPcsPosMarkdownBarcode In atRecords
            ' Every record passed in is marked saved, including records the MERGE did not touch,
            ' such as matched but clean ones in Sync.
            record.m_blnIsNew = False
            record.m_blnIsDirty = False
        Next

        'Return the result of the merge
        Return sqlMerge
    End Function

    ''' <summary>
    ''' Follows the same create, upload, run and drop sequence as BulkMerge, but with a one-column
    ''' #Source holding only keys.
    ''' </summary>
    Protected Shared Function BulkDelete(ByVal atRecords As DbPcsPosMarkdownBarcode(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Integer
        Dim exError As Exception = Nothing

        'Create the temp table
        CreateDeleteSourceTempTable(scConnection, stTransaction)

        Dim intDeleted As Integer
        Try
            'Create the in-memory table and load the in-memory table
            Using dtBulk As DataTable = CreateBulkDeleteTable()

                'Load all the parameters into the DataTable
                Dim drRow As DataRow
                ' Adds one row per record, in array order; no deduplication is done here.
                For Each record As DbPcsPosMarkdownBarcode In atRecords
                    drRow = dtBulk.NewRow
                    record.SetRowDelete(drRow)
                    dtBulk.Rows.Add(drRow)
                Next

                'Write the data out to the temp table
                Using scBulk As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    ' The # prefix names the session-local temp table created above, which is
                    ' visible only on this same connection.
                    scBulk.DestinationTableName = "#Source"
                    For Each column As DataColumn In dtBulk.Columns
                        ' Columns are mapped by name rather than by position, so the DataTable and
                        ' #Source only need to agree on names.
                        scBulk.ColumnMappings.Add(New SqlBulkCopyColumnMapping(column.ColumnName, column.ColumnName))
                    Next

                    'Do the bulk upload to sql
                    scBulk.WriteToServer(dtBulk)
                End Using
            End Using

            Using scDelete As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                ' ExecuteNonQuery returns the number of table rows the join deleted, which becomes
                ' the method's result.
                intDeleted = scDelete.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            exError = ex
        Finally
            ' Uses the same rule as in BulkMerge: the drop is skipped only when a transaction was
            ' passed and an error occurred.
            If exError Is Nothing OrElse stTransaction Is Nothing Then
                'Drop the temp table we no longer need it
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try
        If exError IsNot Nothing Then
            Throw exError
        End If
        Return intDeleted
    End Function

    ''' <summary>
    ''' Runs the MERGE and reads its OUTPUT rows, one per affected target row. It writes generated
    ''' keys back into atRecords and tallies each action into a Changes.
    ''' </summary>
    Protected Shared Function ProcessMerge(ByVal atRecords As DbPcsPosMarkdownBarcode(), ByVal scMerge As SqlCommand, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Changes
        Dim intInserted%, intUpdated%, intDeleted%
        Using drMerge As SqlDataReader = scMerge.ExecuteReader
            Try
                '   OUTPUT INSERTED.[ID], $action, s.[__RecordIndex__] INTO @Output;
                While drMerge.Read
                    ' Deleted rows have no source row, so __RecordIndex__ is NULL and they are
                    ' skipped. For inserts and updates the index is the record's position in
                    ' atRecords, because IDENTITY(0, 1) numbered the #Source rows in upload order;
                    ' the third record gets 2.
                    If Not drMerge.IsDBNull(2) Then 'Column __RecordIndex__
                        ' For an update this assigns the ID the record already holds, so the
                        ' setter raises nothing. For an insert it stores the new key.
                        atRecords(drMerge(2)).ID = drMerge(0) 'Column ID
                    End If
                    ' $action yields the words INSERT, UPDATE or DELETE. Lower-casing them makes
                    ' the match independent of case, and any other value is not counted.
                    Select Case CStr(drMerge(1)).ToLowerInvariant 'Column $action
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
        ' Total is the sum of the three counts; for example, 2 inserts, 3 updates and 1 delete
        ' give a Total of 6.
        Return New Changes(intInserted, intUpdated, intDeleted)
    End Function

    ''' <summary>
    ''' The DataTable is filled in atRecords order, and that upload order is what gives each row its
    ''' __RecordIndex__, which ProcessMerge uses.
    ''' </summary>
    Protected Shared Sub UploadMergeRecordsToTemp(ByVal atRecords As DbPcsPosMarkdownBarcode(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        'Create the in-memory table and load the in-memory table
        Using dtBulk As DataTable = CreateBulkMergeTable()

            'Load all the parameters into the DataTable
            Dim drRow As DataRow
            For Each record As DbPcsPosMarkdownBarcode In atRecords
                drRow = dtBulk.NewRow
                record.SetRowMerge(drRow)
                dtBulk.Rows.Add(drRow)
            Next

            'Write the data out to the temp table
            Using scBulk As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                scBulk.DestinationTableName = "#Source"
                For Each column As DataColumn In dtBulk.Columns
                    ' __RecordIndex__ has no DataTable column and gets no mapping, so the server
                    ' fills it from the identity.
                    scBulk.ColumnMappings.Add(New SqlBulkCopyColumnMapping(column.ColumnName, column.ColumnName))
                Next
                'Do the bulk upload to sql
                scBulk.WriteToServer(dtBulk)
            End Using
        End Using
    End Sub

    Protected Shared Sub CreateMergeSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        ' ID is nullable, but __MODIFIED__ is NOT NULL, so every uploaded row must carry a flag;
        ' SetRowMerge writes one for each record. The identity starts at 0 to line up with array
        ' indexes.
        Dim strSQL As String = "CREATE TABLE [#Source] ([ID] INT, [Barcode] VARCHAR(MAX), [Amount] DECIMAL(29,9), [Enabled] BIT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
        Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    Protected Shared Sub CreateDeleteSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        ' The delete staging table needs only the key column that CreateBulkDelete joins on.
        Dim strSQL As String = "CREATE TABLE [#Source] ([ID] INT)"
        Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    Protected Shared Sub DropSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        ' DROP fails if #Source does not exist on this connection, so the drop can run only after
        ' one of the create methods has succeeded on it.
        Dim strSQL As String = "DROP TABLE [#Source]"
        Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    Protected Shared Function CreateBulkMergeTable() As DataTable
        ' The DataTable name is not used by the bulk copy, which is sent to #Source through
        ' DestinationTableName.
        Dim dtBulk As New DataTable("PosMarkdownBarcodes")
        dtBulk.Columns.Add("ID", GetType(Integer))
        dtBulk.Columns.Add("Barcode", GetType(String))
        dtBulk.Columns.Add("Amount", GetType(Decimal))
        dtBulk.Columns.Add("Enabled", GetType(Boolean))
        ' This column carries each record's dirty flag, which the MERGE update branch checks.
        dtBulk.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        Return dtBulk
    End Function

    Protected Shared Function CreateBulkDeleteTable() As DataTable
        Dim dtBulk As New DataTable("PosMarkdownBarcodes")
        dtBulk.Columns.Add("ID", GetType(Integer))
        Return dtBulk
    End Function

#End Region

#Region "Load Helpers"

	''' <summary>
	''' Returns the first column of the first row as a raw Object; callers do their own conversion.
	''' </summary>
	Protected Shared Function LoadFromScalar(ByVal scCommand As SqlCommand) As Object
        Return scCommand.ExecuteScalar()
	End Function

    ''' <summary>
    ''' Reads at most one record. If the command returns several rows, only the first is used, and
    ''' Nothing is returned when there are none.
    ''' </summary>
    Protected Shared Function LoadFromCommand(ByVal scCommand As SqlCommand) As DbPcsPosMarkdownBarcode
        Dim dbpcsposmarkdownbarcode As DbPcsPosMarkdownBarcode = Nothing
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                If drReader.Read Then
                    dbpcsposmarkdownbarcode = New DbPcsPosMarkdownBarcode(drReader)
                End If
            Finally
                drReader.Close()
            End Try
        End Using
        Return dbpcsposmarkdownbarcode
    End Function

    ''' <summary>
    ''' Builds one object per row with the positional constructor, so the command must return the
    ''' CreateSelect column order.
    ''' </summary>
    Protected Shared Function LoadFromCommandList(ByVal scCommand As SqlCommand) As List(Of DbPcsPosMarkdownBarcode)
        Dim lstRecords As New List(Of DbPcsPosMarkdownBarcode)
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                While drReader.Read
                    lstRecords.Add(New DbPcsPosMarkdownBarcode(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using
        Return lstRecords
    End Function

#End Region

    'Begin Generated Helper Methods for Methods
	Protected Shared Function CreateParam(ByVal strName As String, ByVal sdtType As SqlDbType, ByVal objValue As Object) As SqlParameter
		' Binds a value with an explicit SqlDbType, so the server type does not depend on type
		' inference from the value.
		Dim spParam As New SqlParameter(strName, sdtType)
		spParam.Value = objValue
		Return spParam
	End Function

	Protected Shared Function CreateCount(ByVal astrWhere As String(), ByVal aspParams As SqlParameter(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
		Dim strSQL As String = "SELECT COUNT(*)" & ControlChars.NewLine &
		 "FROM [PosMarkdownBarcodes]"
        If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then
            strSQL &= ControlChars.NewLine & "WHERE (" & String.Join(")" & ControlChars.NewLine & "AND (", astrWhere) & ")"
        End If
		Dim scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
        scCommand.CommandTimeout = SQLTIMEOUT
        ' A SqlParameter can belong to only one command's collection, so each call needs fresh
        ' parameter objects, as LoadByID builds.
        If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then
            scCommand.Parameters.AddRange(aspParams)
        End If
		Return scCommand
	End Function

	Protected Shared Function CreateSelect(ByVal astrWhere As String(), ByVal aspParams As SqlParameter(), ByVal astrSort As String(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
		' A limit of -1 selects without TOP.
		Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)
	End Function

    Protected Shared Function CreateSelect(ByVal astrWhere As String(), ByVal aspParams As SqlParameter(), ByVal astrSort As String(), ByVal intLimit As Integer, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
		Dim strSQL As String
		' Any negative limit omits TOP. A limit of 0 gives TOP (0), which returns no rows, and 5
		' gives SELECT TOP (5) [ID], ...
		If intLimit < 0 Then
			strSQL = "SELECT "
		Else
			strSQL = "SELECT TOP (" & intLimit & ") "
		End If
		strSQL &= "[ID], [Barcode], [Amount], [Enabled]" & ControlChars.NewLine & _
		"FROM [PosMarkdownBarcodes]"
        If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then
            strSQL &= ControlChars.NewLine & "WHERE (" & String.Join(")" & ControlChars.NewLine & "AND (", astrWhere) & ")"
        End If
        If astrSort IsNot Nothing AndAlso astrSort.Length > 0 Then
            ' Sort fragments are joined with commas, so {"[Amount] DESC", "[ID]"} becomes ORDER BY
            ' [Amount] DESC, [ID].
            strSQL &= ControlChars.NewLine & "ORDER BY " & String.Join(", ", astrSort)
        End If
		Dim scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
        scCommand.CommandTimeout = SQLTIMEOUT
        If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then
            scCommand.Parameters.AddRange(aspParams)
        End If
		Return scCommand
	End Function

	Protected Shared Function CreateInsert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
		' The generated key is captured with OUTPUT INTO a table variable and then selected, so
		' the insert and the key read happen in one round trip.
		Dim strSQL As String = "DECLARE @Output TABLE([ID] INT);" & ControlChars.NewLine & _
		"INSERT INTO [PosMarkdownBarcodes] ([Barcode], [Amount], [Enabled])" & ControlChars.NewLine & _
		"OUTPUT INSERTED.[ID] INTO @Output" & ControlChars.NewLine & _
		"VALUES (@Barcode, @Amount, @Enabled);" & ControlChars.NewLine & _
		"SELECT * FROM @Output"
        Dim scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
        scCommand.CommandTimeout = SQLTIMEOUT
        ' The Add order defines the positions that SetParamsInsert fills.
        scCommand.Parameters.Add("@Barcode", SqlDbType.VarChar)
        scCommand.Parameters.Add("@Amount", SqlDbType.Decimal)
        scCommand.Parameters.Add("@Enabled", SqlDbType.Bit)
        Return scCommand
	End Function

	Protected Shared Function CreateUpdate(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
		Dim strSQL As String = "UPDATE [PosMarkdownBarcodes]" & ControlChars.NewLine & _
		"SET [Barcode] = @Barcode, [Amount] = @Amount, [Enabled] = @Enabled" & ControlChars.NewLine & _
		"WHERE ([ID] = @ID)"
        Dim scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
        scCommand.CommandTimeout = SQLTIMEOUT
        ' @ID is added first to match position 0 in SetParamsUpdate.
        scCommand.Parameters.Add("@ID", SqlDbType.Int)
        scCommand.Parameters.Add("@Barcode", SqlDbType.VarChar)
        scCommand.Parameters.Add("@Amount", SqlDbType.Decimal)
        scCommand.Parameters.Add("@Enabled", SqlDbType.Bit)
        Return scCommand
	End Function

	Protected Shared Function CreateDelete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
		Dim strSQL As String = "DELETE FROM [PosMarkdownBarcodes]" & ControlChars.NewLine & _
		"WHERE [ID] = @ID"
		Dim scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
        scCommand.CommandTimeout = SQLTIMEOUT
        ' This single parameter is filled by SetParamsDelete.
        scCommand.Parameters.Add("@ID", SqlDbType.Int)
        Return scCommand
	End Function

    Protected Shared Function CreateBulkMerge(ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal astrPartitionFields As String(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        ' @Output buffers the MERGE output, and the final SELECT returns it to ProcessMerge as ID,
        ' action and record index, in that order. The ON clause matches equal IDs, or two NULL
        ' IDs.
        Dim strSQL As String = "DECLARE @Output TABLE([ID] INT, [__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & ControlChars.NewLine & _
        "MERGE INTO [PosMarkdownBarcodes] AS d" & ControlChars.NewLine & _
        "USING [#Source] AS s" & ControlChars.NewLine & _
        "ON (((d.[ID] IS NOT NULL AND s.[ID] IS NOT NULL AND d.[ID] = s.[ID]) OR (d.[ID] IS NULL AND s.[ID] IS NULL)))" & ControlChars.NewLine
        If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
            strSQL = strSQL & "AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField As String) "d." & EscapeSqlName(strField) & " = s." & EscapeSqlName(strField)).ToArray) & ")" & ControlChars.NewLine
        End If
        ' A record made in code carries ID 0 from its field default, so it matches no row unless a
        ' row with ID 0 exists, and it reaches this insert branch. ID is left out of the column
        ' list so the server generates it.
        If blnInsert Then
            strSQL &= "WHEN NOT MATCHED BY TARGET" & ControlChars.NewLine
            strSQL &= "    THEN INSERT ([Barcode], [Amount], [Enabled])" & ControlChars.NewLine
            strSQL &= "    VALUES (s.[Barcode], s.[Amount], s.[Enabled])" & ControlChars.NewLine
        End If
        ' NOT MATCHED BY SOURCE covers table rows with no #Source row, so without partition fields
        ' every such row is deleted.
        If blnDelete Then
            If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
                strSQL = strSQL & "WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField As String) "d." & EscapeSqlName(strField) & " = @" & strField).ToArray) & ")" & ControlChars.NewLine
            Else
                strSQL &= "WHEN NOT MATCHED BY SOURCE" & ControlChars.NewLine
            End If
            strSQL &= "    THEN DELETE" & ControlChars.NewLine
        End If
        If blnUpdate Then
            ' Only matched rows uploaded with __MODIFIED__ = 1 are updated. Matched clean rows get
            ' no action and produce no output row.
            strSQL = strSQL & "WHEN MATCHED AND " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & ControlChars.NewLine
            strSQL &= "    THEN UPDATE SET d.[Barcode] = s.[Barcode], d.[Amount] = s.[Amount], d.[Enabled] = s.[Enabled]" & ControlChars.NewLine
        End If
        ' For deleted rows INSERTED.[ID] and s.[__RecordIndex__] are NULL, which is why
        ' ProcessMerge checks the index column before writing an ID back.
        strSQL &= "OUTPUT INSERTED.[ID], $action, s.[__RecordIndex__] INTO @Output;" & ControlChars.NewLine
        strSQL &= "SELECT * FROM @Output"
        Dim scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
        scCommand.CommandTimeout = SQLTIMEOUT
        Return scCommand
    End Function

    Protected Shared Function CreateBulkDelete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        ' Uses the same key condition as the MERGE, so each #Source ID removes the table row with
        ' that ID.
        Dim strSQL As String = "DELETE d" & ControlChars.NewLine & _
        "FROM [PosMarkdownBarcodes] d" & ControlChars.NewLine & _
        "INNER JOIN [#Source] s ON (((d.[ID] IS NOT NULL AND s.[ID] IS NOT NULL AND d.[ID] = s.[ID]) OR (d.[ID] IS NULL AND s.[ID] IS NULL)))"
        Dim scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
        scCommand.CommandTimeout = SQLTIMEOUT
        Return scCommand
    End Function

    Protected Shared Function EscapeSqlName(ByVal strName As String) As String
        ' Wraps a name in brackets and doubles any closing bracket inside it, so a]b becomes
        ' [a]]b].
        Return "[" & strName.Replace("]", "]]") & "]"
    End Function
	'End Generated Helper Methods for Methods

    'Begin Changes Helper
    Public Structure Changes
        ''' <summary>
        ''' Total is computed only in the constructor; changing the other fields later does not
        ''' update it.
        ''' </summary>
        Public Total As Integer
        Public Inserted As Integer
        Public Updated As Integer
        Public Deleted As Integer

        Public Sub New(ByVal intInserted As Integer, ByVal intUpdated As Integer, ByVal intDeleted As Integer)
            ' For example, New Changes(1, 4, 0) gives a Total of 5.
            Total = intInserted + intUpdated + intDeleted
            Inserted = intInserted
            Updated = intUpdated
            Deleted = intDeleted
        End Sub
    End Structure
    'End Changes Helper

    'Begin Ordinals Helper
    ''' <summary>
    ''' Caches the ordinals from the DataReader for faster reading.  All of the Ordinals must be 
    ''' present in the DataReader being used.
    ''' </summary>
    Public NotInheritable Class Ordinals

        ''' <summary>
        ''' Each ordinal is -1 when the reader has no matching column, and the record constructor
        ''' then skips that field.
        ''' </summary>
        Public FieldID As Integer
        Public FieldBarcode As Integer
        Public FieldAmount As Integer
        Public FieldEnabled As Integer

        Public Sub New(ByVal drReader As SqlDataReader, Optional ByVal strFieldPrefix As String = Nothing)
            Dim lstColumns As New List(Of String)
            ' Names are lower-cased so that the lookups below ignore case.
            For x As Integer = 0 To drReader.FieldCount - 1
                lstColumns.Add(drReader.GetName(x).ToLower)
            Next
            ' The optional prefix is prepended before the lookup, so a prefix of m_ looks for a
            ' column named m_id. IndexOf returns the first match if a name occurs twice.
            FieldID = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "ID").ToLower)
            FieldBarcode = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "Barcode").ToLower)
            FieldAmount = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "Amount").ToLower)
            FieldEnabled = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "Enabled").ToLower)
        End Sub
    End Class
    'End Ordinals Helper

#Region "Async Methods"


    'Begin Generated Methods
#Region "Async Select Methods"
    ''' <summary>
    ''' Mirrors GetCount, but awaits ExecuteScalarAsync.
    ''' </summary>
    Public Shared Async Function GetCountAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return Await LoadFromScalarAsync(scCommand)
        End Using
    End Function

    Public Shared Async Function LoadAllAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of List(Of DbPcsPosMarkdownBarcode))
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return Await LoadFromCommandListAsync(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Like LoadByID, it returns Nothing when no row has the ID.
    ''' </summary>
    Public Shared Async Function LoadByIDAsync(ByVal intID As Integer, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of DbPcsPosMarkdownBarcode)
        Dim strWhere As String() = New String() {"[ID] = @ID"}
        Dim aspParams As SqlParameter() = New SqlParameter() {
            CreateParam("@ID", SqlDbType.Int, intID)}
        Using scCommand As SqlCommand = CreateSelect(strWhere, aspParams, Nothing, scConnection, stTransaction)
            Return Await LoadFromCommandAsync(scCommand)
        End Using
    End Function

#End Region
    'Save method
    Public Async Function SaveAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task
        ' Uses the same three-way choice as Save: new records are inserted, dirty existing records
        ' are updated, and clean existing records send nothing.
        If m_blnIsNew Then
            Using scCommand As SqlCommand = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scCommand)
                Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync()
                    Try
                        If Await drReader.ReadAsync() Then
                            ' The new key is written through the setter, so PropertyChanged("ID")
                            ' fires.
                            Me.ID = drReader(0)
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
                ' As in Save, the affected-row count is not checked before the flags are cleared.
                Await scCommand.ExecuteNonQueryAsync()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        End If
    End Function

    'Delete method
    Public Async Function DeleteAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task
        ' Records never inserted send nothing.
        If Not m_blnIsNew Then
            Using scCommand As SqlCommand = CreateDelete(scConnection, stTransaction)
                SetParamsDelete(scCommand)
                Await scCommand.ExecuteNonQueryAsync()
            End Using
        End If
    End Function

#Region "Load Async Helpers"

    Protected Shared Async Function LoadFromScalarAsync(ByVal scCommand As SqlCommand) As Task(Of Object)
        Return Await scCommand.ExecuteScalarAsync()
    End Function

    Protected Shared Async Function LoadFromCommandAsync(ByVal scCommand As SqlCommand) As Task(Of DbPcsPosMarkdownBarcode)
        Dim dbpcsposmarkdownbarcode As DbPcsPosMarkdownBarcode = Nothing
        Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync()
            Try
                ' Reads at most one row; Nothing is returned when the query yields none.
                If Await drReader.ReadAsync Then
                    dbpcsposmarkdownbarcode = New DbPcsPosMarkdownBarcode(drReader)
                End If
            Finally
                drReader.Close()
            End Try
        End Using
        Return dbpcsposmarkdownbarcode
    End Function

    Protected Shared Async Function LoadFromCommandListAsync(ByVal scCommand As SqlCommand) As Task(Of List(Of DbPcsPosMarkdownBarcode))
        Dim lstRecords As New List(Of DbPcsPosMarkdownBarcode)
        Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync()
            Try
                While Await drReader.ReadAsync
                    lstRecords.Add(New DbPcsPosMarkdownBarcode(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using
        Return lstRecords
    End Function

#End Region

#Region "Bulk Operations"

    ''' <summary>
    ''' Filters new or dirty records exactly like the synchronous bulk Save.
    ''' </summary>
    Public Shared Async Function SaveAsync(ByVal lstRecords As List(Of DbPcsPosMarkdownBarcode), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
        Dim lstChanged As New LinkedList(Of DbPcsPosMarkdownBarcode)
        For Each record In lstRecords
            If record.m_blnIsNew OrElse record.m_blnIsDirty Then
                lstChanged.AddLast(record)
            End If
        Next
        Return Await BulkMergeAsync(lstChanged.ToArray, True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' As with Sync, any table row whose ID is absent from the list is deleted, and an empty list
    ''' clears the table.
    ''' </summary>
    Public Shared Async Function SyncAsync(ByVal lstRecords As List(Of DbPcsPosMarkdownBarcode), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
        Return Await BulkMergeAsync(lstRecords.ToArray, True, True, True, scConnection, stTransaction)
    End Function

    Public Shared Async Function DeleteAsync(ByVal lstRecords As List(Of DbPcsPosMarkdownBarcode), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        Return Await BulkDeleteAsync(lstRecords.ToArray, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Follows the same sequence and flag reset as BulkMerge; records keep their pending state when
    ''' anything throws.
    ''' </summary>
    Protected Shared Async Function BulkMergeAsync(ByVal atRecords As DbPcsPosMarkdownBarcode(), ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Changes)
        Dim exError As Exception = Nothing

        'Create the temp table
        Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)

        Dim sqlMerge As New Changes
        Try
            'Upload the records to the temp table
            Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)

            '   MERGE INTO [Table] AS Dest
            '   USING [#Source] AS Source ON dest.[PrimaryKey] = source.[PrimaryKey]
            '   WHEN NOT MATCHED THEN INSERT ...
            '   WHEN MATCHED THEN UPDATE...
            '   WHEN NOT MATCHED BY SOURCE THEN
            '   OUTPUT ...
            Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                sqlMerge = Await ProcessMergeAsync(atRecords, scMerge, scConnection, stTransaction)
            End Using
        Catch ex As Exception
            exError = ex
        Finally
            ' Await cannot appear in a Finally block in Visual Basic, so the synchronous
            ' DropSourceTempTable runs here and blocks the thread.
            If exError Is Nothing OrElse stTransaction Is Nothing Then
                'Drop the temp table we no longer need it
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try
        If exError IsNot Nothing Then
            Throw exError
        End If

        'Reset the state of the records
        For Each record As DbPcsPosMarkdownBarcode In atRecords
            record.m_blnIsNew = False
            record.m_blnIsDirty = False
        Next

        'Return the result of the merge
        Return sqlMerge
    End Function

    Protected Shared Async Function BulkDeleteAsync(ByVal atRecords As DbPcsPosMarkdownBarcode(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Integer)
        Dim exError As Exception = Nothing

        'Create the temp table
        Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)

        Dim intDeleted As Integer
        Try
            'Create the in-memory table and load the in-memory table
            Using dtBulk As DataTable = CreateBulkDeleteTable()

                'Load all the parameters into the DataTable
                Dim drRow As DataRow
                For Each record As DbPcsPosMarkdownBarcode In atRecords
                    drRow = dtBulk.NewRow
                    record.SetRowDelete(drRow)
                    dtBulk.Rows.Add(drRow)
                Next

                'Write the data out to the temp table
                Using scBulk As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    scBulk.DestinationTableName = "#Source"
                    For Each column As DataColumn In dtBulk.Columns
                        scBulk.ColumnMappings.Add(New SqlBulkCopyColumnMapping(column.ColumnName, column.ColumnName))
                    Next

                    'Do the bulk upload to sql
                    Await scBulk.WriteToServerAsync(dtBulk)
                End Using
            End Using

            '   DELETE d
            '   FROM [Table] d
            '   INNER JOIN [#Source] s ON d.[PrimaryKey] = s.[PrimaryKey]
            Using scDelete As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                ' Returns the number of table rows the join deleted.
                intDeleted = Await scDelete.ExecuteNonQueryAsync()
            End Using
        Catch ex As Exception
            exError = ex
        Finally
            ' Uses the same drop rule as BulkMerge, and calls the synchronous drop for the same
            ' Finally restriction.
            If exError Is Nothing OrElse stTransaction Is Nothing Then
                'Drop the temp table we no longer need it
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try
        If exError IsNot Nothing Then
            Throw exError
        End If
        Return intDeleted
    End Function

    Protected Shared Async Function ProcessMergeAsync(ByVal atRecords As DbPcsPosMarkdownBarcode(), ByVal scMerge As SqlCommand, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Changes)
        Dim intInserted%, intUpdated%, intDeleted%
        Using drMerge As SqlDataReader = Await scMerge.ExecuteReaderAsync
            Try
                '   OUTPUT INSERTED.[ID], $action, s.[__RecordIndex__] INTO @Output;
                While Await drMerge.ReadAsync
                    ' A NULL index marks a deleted row. Any other value is an index into
                    ' atRecords, in upload order.
                    If Not drMerge.IsDBNull(2) Then 'Column __RecordIndex__
                        atRecords(drMerge(2)).ID = drMerge(0) 'Column ID
                    End If
                    Select Case CStr(drMerge(1)).ToLowerInvariant 'Column $action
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
    ''' Upload order fixes each row's __RecordIndex__, exactly as in UploadMergeRecordsToTemp.
    ''' </summary>
    Protected Shared Async Function UploadMergeRecordsToTempAsync(ByVal atRecords As DbPcsPosMarkdownBarcode(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        'Create the in-memory table and load the in-memory table
        Using dtBulk As DataTable = CreateBulkMergeTable()

            'Load all the parameters into the DataTable
            Dim drRow As DataRow
            For Each record As DbPcsPosMarkdownBarcode In atRecords
                drRow = dtBulk.NewRow
                record.SetRowMerge(drRow)
                dtBulk.Rows.Add(drRow)
            Next

            'Write the data out to the temp table
            Using scBulk As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                scBulk.DestinationTableName = "#Source"
                For Each column As DataColumn In dtBulk.Columns
                    scBulk.ColumnMappings.Add(New SqlBulkCopyColumnMapping(column.ColumnName, column.ColumnName))
                Next
                'Do the bulk upload to sql
                Await scBulk.WriteToServerAsync(dtBulk)
            End Using
        End Using
    End Function

    Protected Shared Async Function CreateMergeSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        ' Must stay identical to the synchronous definition, because both feed the same
        ' CreateBulkMerge SQL and the same column mappings.
        Dim strSQL As String = "CREATE TABLE [#Source] ([ID] INT, [Barcode] VARCHAR(MAX), [Amount] DECIMAL(29,9), [Enabled] BIT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
        Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    Protected Shared Async Function CreateDeleteSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        Dim strSQL As String = "CREATE TABLE [#Source] ([ID] INT)"
        Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    Protected Shared Async Function DropSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        ' Fails if #Source does not exist on this connection.
        Dim strSQL As String = "DROP TABLE [#Source]"
        Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

#End Region
    'End Generated Methods
#End Region

End Class
