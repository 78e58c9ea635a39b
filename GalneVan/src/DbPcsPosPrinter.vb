' Maps rows of the [PosPrinter] table to objects and writes them back, with a blocking and an
' Async form of most operations. Each instance carries two flags, new and dirty: the parameterless
' constructor marks it new, property setters mark it dirty, and a successful save clears both, so
' Save can choose between INSERT, UPDATE or no command. The list methods bulk-copy records into a
' session temp table [#Source], run one MERGE or DELETE join against it, then drop it. The
' connection must therefore be open, and only one such bulk call may run on it at a time. The
' Create* helpers build the SQL text, and the SetParams* and SetRow* methods fill values by
' position in the same fixed column order those helpers use.
Imports System.Data.SqlClient
Imports System.ComponentModel

''' <summary>
''' Raises PropertyChanged whenever a setter really changes a value, so bound views see edits. This
''' includes PosPrinterID, which is the one setter that does not also set the dirty flag.
''' </summary>
Public Class DbPcsPosPrinter
    Implements INotifyPropertyChanged
    ''' <summary>
    ''' CommandTimeout is in seconds, so 30 gives 30 seconds per command.
    ''' </summary>
    Public Const SQLTIMEOUT As Integer = 30

#Region "Class Data"
    ''' <summary>
    ''' This name is used by the upload DataTable, by the [#Source] temp table and by the MERGE's
    ''' WHEN MATCHED test, and all three must spell it alike. SqlBulkCopy maps columns by name, and
    ''' the MERGE updates only the rows where this bit is 1.
    ''' </summary>
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

    ''' <summary>
    ''' Fired from RaisePropertyChanged with the property name as a plain string, so each setter's
    ''' string must match its property name for bindings to react.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged


    ' Class Data
    Private m_gPosPrinterID As Guid
    Private m_strName As String
    Private m_strReceiptName As String
    Private m_strDevice As String
    Private m_intPrinterType As Integer
    Private m_intWidthChars As Integer
    Private m_dblFontSize As Double
    Private m_intCutDots As Integer
    Private m_blnActive As Boolean
    ''' <summary>
    ''' True only for objects built by the parameterless constructor, until a save succeeds. It
    ''' makes Save choose INSERT over UPDATE and makes the single Delete skip the command.
    ''' </summary>
    Private m_blnIsNew As Boolean
    ''' <summary>
    ''' Set by every setter except PosPrinterID's when the value changes. It is uploaded as the
    ''' __MODIFIED__ bit, so bulk merges update only edited rows.
    ''' </summary>
    Private m_blnIsDirty As Boolean

#End Region

#Region "Public Properties"
    ''' <summary>
    ''' Changing the key raises PropertyChanged but leaves the dirty flag alone. On a loaded,
    ''' unedited record this change alone therefore makes Save issue no command.
    ''' </summary>
    Public Property PosPrinterID As Guid
        Get
            Return m_gPosPrinterID
        End Get
        Set(ByVal Value As Guid)
            ' Object.Equals boxes both sides and compares them by value, so assigning the current
            ' value raises no event and sets no flag; for strings the comparison is ordinal, and
            ' Nothing equals Nothing.
            If Not (Object.Equals(m_gPosPrinterID, Value)) Then
                m_gPosPrinterID = Value
                RaisePropertyChanged("PosPrinterID")
            End If
        End Set
    End Property

    Public Property Name As String
        Get
            Return m_strName
        End Get
        Set(ByVal Value As String)
            If Not (Object.Equals(m_strName, Value)) Then
                m_strName = Value
                ' Marks the record for UPDATE in Save and for the WHEN MATCHED branch in bulk
                ' merges.
                m_blnIsDirty = True
                RaisePropertyChanged("Name")
            End If
        End Set
    End Property

    Public Property ReceiptName As String
        Get
            Return m_strReceiptName
        End Get
        Set(ByVal Value As String)
            If Not (Object.Equals(m_strReceiptName, Value)) Then
                m_strReceiptName = Value
                m_blnIsDirty = True
                RaisePropertyChanged("ReceiptName")
            End If
        End Set
    End Property

    Public Property Device As String
        Get
            Return m_strDevice
        End Get
        Set(ByVal Value As String)
            If Not (Object.Equals(m_strDevice, Value)) Then
                m_strDevice = Value
                m_blnIsDirty = True
                RaisePropertyChanged("Device")
            End If
        End Set
    End Property

    Public Property PrinterType As Integer
        Get
            Return m_intPrinterType
        End Get
        Set(ByVal Value As Integer)
            If Not (Object.Equals(m_intPrinterType, Value)) Then
                m_intPrinterType = Value
                m_blnIsDirty = True
                RaisePropertyChanged("PrinterType")
            End If
        End Set
    End Property

    Public Property WidthChars As Integer
        Get
            Return m_intWidthChars
        End Get
        Set(ByVal Value As Integer)
            If Not (Object.Equals(m_intWidthChars, Value)) Then
                m_intWidthChars = Value
                m_blnIsDirty = True
                RaisePropertyChanged("WidthChars")
            End If
        End Set
    End Property

    Public Property FontSize As Double
        Get
            Return m_dblFontSize
        End Get
        Set(ByVal Value As Double)
            ' The Double comparison is exact, so 12.0 against 12.000000001 counts as a change.
            ' Double.Equals treats NaN as equal to NaN, so assigning NaN twice raises the event
            ' only once.
            If Not (Object.Equals(m_dblFontSize, Value)) Then
                m_dblFontSize = Value
                m_blnIsDirty = True
                RaisePropertyChanged("FontSize")
            End If
        End Set
    End Property

    Public Property CutDots As Integer
        Get
            Return m_intCutDots
        End Get
        Set(ByVal Value As Integer)
            If Not (Object.Equals(m_intCutDots, Value)) Then
                m_intCutDots = Value
                m_blnIsDirty = True
                RaisePropertyChanged("CutDots")
            End If
        End Set
    End Property

    Public Property Active As Boolean
        Get
            Return m_blnActive
        End Get
        Set(ByVal Value As Boolean)
            If Not (Object.Equals(m_blnActive, Value)) Then
                m_blnActive = Value
                m_blnIsDirty = True
                RaisePropertyChanged("Active")
            End If
        End Set
    End Property

#End Region

#Region "Public Shared Methods"
    ''' <summary>
    ''' Builds SELECT COUNT(*) with no WHERE clause, so the result counts every row of the table.
    ''' COUNT(*) yields an int, which CInt unboxes.
    ''' </summary>
    Public Shared Function GetCount(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Integer
        ' Do the query
        Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return CInt(LoadFromScalar(scCommand))
        End Using
    End Function

    ''' <summary>
    ''' No filter or sort is passed, so rows come back in whatever order the server chooses. An
    ''' empty table gives an empty list, not Nothing.
    ''' </summary>
    Public Shared Function LoadAll(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As List(Of DbPcsPosPrinter)
        ' Do the query
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' The ID goes in as a typed UniqueIdentifier parameter, not into the SQL text. When no row
    ''' matches, LoadFromCommand returns Nothing.
    ''' </summary>
    Public Shared Function LoadByID(ByVal gPosPrinterID As Guid, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As DbPcsPosPrinter
        ' Do the query
        Using scCommand As SqlCommand = CreateSelect(New String() {"[PosPrinterID] = @PosPrinterID"}, New SqlParameter() {CreateParam("@PosPrinterID", SqlDbType.UniqueIdentifier, gPosPrinterID)}, Nothing, scConnection, stTransaction)
            Return LoadFromCommand(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' New records are inserted with all nine columns; loaded records are updated only when dirty,
    ''' and an unchanged loaded record costs no round trip. The flags are cleared only after
    ''' ExecuteNonQuery returns, so a failing command leaves them set and a retry makes the same
    ''' choice.
    ''' </summary>
    Public Sub Save(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)
        ' Save the record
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
    ''' Records never saved are skipped, since no row for them exists yet. The object's flags are
    ''' not touched by the delete.
    ''' </summary>
    Public Sub Delete(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)
        ' Delete the record
        If Not m_blnIsNew Then
            Using scCommand As SqlCommand = CreateDelete(scConnection, stTransaction)
                SetParamsDelete(scCommand)
                scCommand.ExecuteNonQuery()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Sends only new or dirty records, and merges with insert and update enabled but delete
    ''' disabled, so table rows absent from the list are kept. Example: of five records, one new and
    ''' two dirty, three are uploaded; if the new ID is not yet in the table and the other two are,
    ''' the result is Changes(1, 2, 0) with Total 3.
    ''' </summary>
    Public Shared Function Save(ByVal lstRecords As List(Of DbPcsPosPrinter), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Changes
        ' Keeps the input order, which is the order rows are added to the upload table.
        Dim lstChanging As New LinkedList(Of DbPcsPosPrinter)()
        For Each dbRecord As DbPcsPosPrinter In lstRecords
            ' Check for records to be saved
            If (dbRecord.m_blnIsNew OrElse dbRecord.m_blnIsDirty) Then
                lstChanging.AddLast(dbRecord)
            End If
        Next
        Return BulkMerge(lstChanging.ToArray(), True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Uploads every record and enables all three branches. Listed IDs missing from the table are
    ''' inserted, dirty ones are updated, clean matched ones are left alone, and table rows whose ID
    ''' is not in the list are deleted. An empty list therefore deletes every row of [PosPrinter].
    ''' </summary>
    Public Shared Function Sync(ByVal lstRecords As List(Of DbPcsPosPrinter), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Changes
        Return BulkMerge(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Uploads only the keys and deletes by join. The result counts rows actually removed, so IDs
    ''' that are not in the table add nothing. Unlike the single Delete, records still flagged new
    ''' are not filtered out first.
    ''' </summary>
    Public Shared Function Delete(ByVal lstRecords As List(Of DbPcsPosPrinter), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Integer
        Return BulkDelete(lstRecords.ToArray(), scConnection, stTransaction)
    End Function
#End Region

#Region "Protected Shared Methods"
    ''' <summary>
    ''' Runs create, upload, merge and drop in that order, all on one connection and transaction.
    ''' The CREATE runs before the Try, so if it fails there is nothing to drop and its exception
    ''' propagates directly. Flags on the records are cleared only after the merge and the drop have
    ''' both succeeded.
    ''' </summary>
    Protected Shared Function BulkMerge(ByVal atRecords As DbPcsPosPrinter(), ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Changes
        Dim brvChanges As Changes
        ' Holds a failure from the Try so that the cleanup can run before the failure is rethrown.
        Dim oException As Exception = Nothing

        ' Set up temp tables
        CreateMergeSourceTempTable(scConnection, stTransaction)

        Try
            ' Transfer data
            UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)

            ' Merge data
            Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                brvChanges = ProcessMerge(atRecords, scMerge, scConnection, stTransaction)
            End Using
        Catch ex As Exception
            oException = ex
        Finally
            ' Drop temp tables
            If oException Is Nothing OrElse stTransaction Is Nothing Then
                ' Without a transaction, or after success, the table is dropped. After a failure
                ' inside a caller's transaction the drop is skipped, so no further command is sent
                ' on that transaction before the original exception is rethrown. The table was
                ' created inside that transaction, so a rollback by the caller removes it.
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try
        If Not oException Is Nothing Then Throw oException

        ' Reset modification flag
        For Each dbRecord As DbPcsPosPrinter In atRecords
            ' Every uploaded record is marked clean, including matched records the MERGE left
            ' untouched. New records stop counting as new, so a later single Save updates them
            ' instead of inserting them.
            dbRecord.m_blnIsNew = False
            dbRecord.m_blnIsDirty = False
        Next

        ' Return changes
        Return brvChanges
    End Function

    ''' <summary>
    ''' Follows the same create, upload, run, drop order and the same cleanup rule as BulkMerge, but
    ''' with a one-column [#Source]. The result is the row count that ExecuteNonQuery reports for
    ''' the DELETE join.
    ''' </summary>
    Protected Shared Function BulkDelete(ByVal atRecords As DbPcsPosPrinter(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Integer
        Dim intAffected As Integer

        Dim oException As Exception = Nothing

        ' Set up temp tables
        CreateDeleteSourceTempTable(scConnection, stTransaction)

        Try
            ' Transfer data
            Using dtUpload As DataTable = CreateBulkDeleteTable()
                ' Add records to table
                Dim drRow As DataRow
                For Each dbRecord As DbPcsPosPrinter In atRecords
                    drRow = dtUpload.NewRow()
                    dbRecord.SetRowDelete(drRow)
                    dtUpload.Rows.Add(drRow)
                Next

                ' Upload data
                Using bcCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    ' Passing stTransaction enlists the copy in the same transaction as the CREATE
                    ' before it and the DELETE after it, so the uploaded rows are visible to that
                    ' DELETE.
                    bcCopy.DestinationTableName = "#Source"
                    ' Mapping by name rather than by position lets the DataTable leave out columns
                    ' of #Source; this mapping pattern is shared with the merge upload.
                    For Each dcColumn As DataColumn In dtUpload.Columns
                        bcCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                    Next
                    bcCopy.WriteToServer(dtUpload)
                End Using
            End Using

            ' Merge data
            Using scMerge As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                intAffected = scMerge.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            oException = ex
        Finally
            ' Drop temp tables
            If oException Is Nothing OrElse stTransaction Is Nothing Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try
        If Not oException Is Nothing Then Throw oException

        Return intAffected
    End Function

    ''' <summary>
    ''' The MERGE batch returns one row for each target row it touched, with the action name in
    ''' column 0, and counting those rows by value gives the totals. Matched rows whose __MODIFIED__
    ''' bit is 0 take no action and produce no row, so they appear in no count.
    ''' </summary>
    Protected Shared Function ProcessMerge(ByVal atRecords As DbPcsPosPrinter(), ByVal scMerge As SqlCommand, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Changes
        ' Merge Data
        Dim intInserted As Integer = 0
        Dim intUpdated As Integer = 0
        Dim intDeleted As Integer = 0
        ' Execute inserts, updates or deletes
        Using drMerge As SqlDataReader = scMerge.ExecuteReader()
            Try
                While drMerge.Read()
                    ' $action comes back in upper case, such as INSERT, and lowering it makes the
                    ' cases match; any other value is ignored.
                    Select Case CStr(drMerge(0)).ToLowerInvariant()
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

        ' Save return
        Return (New Changes(intInserted, intUpdated, intDeleted))
    End Function

    ''' <summary>
    ''' Copies each record into a DataTable row in CreateBulkMergeTable's layout, then sends all
    ''' rows to [#Source] in one SqlBulkCopy. __RecordIndex__ has no source column, so the IDENTITY
    ''' fills it, numbering rows from 0 upward.
    ''' </summary>
    Protected Shared Sub UploadMergeRecordsToTemp(ByVal atRecords As DbPcsPosPrinter(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        ' Upload data
        Using dtUpload As DataTable = CreateBulkMergeTable()
            Dim drRow As DataRow

            ' Add records to table
            For Each dbRecord As DbPcsPosPrinter In atRecords
                drRow = dtUpload.NewRow()
                dbRecord.SetRowMerge(drRow)
                dtUpload.Rows.Add(drRow)
            Next

            ' Upload data
            Using bcCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                ' A name starting with # addresses the session temp table created just before on
                ' this connection.
                bcCopy.DestinationTableName = "#Source"
                For Each dcColumn As DataColumn In dtUpload.Columns
                    bcCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                Next
                bcCopy.WriteToServer(dtUpload)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Defines the table the merge reads: the nine data columns, an IDENTITY(0, 1) row number and
    ''' the NOT NULL modified bit. Each upload row must therefore supply __MODIFIED__. A second
    ''' create on the same session before the drop fails, because [#Source] already exists.
    ''' </summary>
    Protected Shared Sub CreateMergeSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        ' Setup sql
        Dim strSql As String = "CREATE TABLE [#Source] ([PosPrinterID] UNIQUEIDENTIFIER, [Name] NVARCHAR(MAX), [ReceiptName] VARCHAR(MAX), [Device] NVARCHAR(MAX), [PrinterType] INT, [WidthChars] INT, [FontSize] FLOAT, [CutDots] INT, [Active] BIT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"

        ' Do the command
        Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Holds only the key, which is all that CreateBulkDelete joins on.
    ''' </summary>
    Protected Shared Sub CreateDeleteSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        ' Setup sql
        Dim strSql As String = "CREATE TABLE [#Source] ([PosPrinterID] UNIQUEIDENTIFIER)"

        ' Do the command
        Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Removes [#Source] so that the next bulk call on this session can create it again.
    ''' </summary>
    Protected Shared Sub DropSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        ' Setup sql
        Dim strSql As String = "DROP TABLE [#Source]"

        ' Do the command
        Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Column order here must match SetRowMerge's positional writes to indexes 0 through 9. The
    ''' names must match [#Source], since the bulk copy maps by name.
    ''' </summary>
    Protected Shared Function CreateBulkMergeTable() As DataTable
        Dim dtReturn As New DataTable("PosPrinter")
        dtReturn.Columns.Add("PosPrinterID", GetType(Guid))
        dtReturn.Columns.Add("Name", GetType(String))
        dtReturn.Columns.Add("ReceiptName", GetType(String))
        dtReturn.Columns.Add("Device", GetType(String))
        dtReturn.Columns.Add("PrinterType", GetType(Integer))
        dtReturn.Columns.Add("WidthChars", GetType(Integer))
        dtReturn.Columns.Add("FontSize", GetType(Double))
        dtReturn.Columns.Add("CutDots", GetType(Integer))
        dtReturn.Columns.Add("Active", GetType(Boolean))
        dtReturn.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        Return dtReturn
    End Function

    ''' <summary>
    ''' The single key column matches both SetRowDelete's index 0 and the temp table made by
    ''' CreateDeleteSourceTempTable.
    ''' </summary>
    Protected Shared Function CreateBulkDeleteTable() As DataTable
        Dim dtReturn As New DataTable("PosPrinter")
        dtReturn.Columns.Add("PosPrinterID", GetType(Guid))
        Return dtReturn
    End Function

    ''' <summary>
    ''' Returns the first column of the first row, or Nothing when the query yields no rows.
    ''' </summary>
    Protected Shared Function LoadFromScalar(ByVal scCommand As SqlCommand) As Object
        Return scCommand.ExecuteScalar()
    End Function

    ''' <summary>
    ''' Reads at most one row: a second matching row is ignored, and no row gives Nothing. The
    ''' reader constructor expects the column order that CreateSelect writes.
    ''' </summary>
    Protected Shared Function LoadFromCommand(ByVal scCommand As SqlCommand) As DbPcsPosPrinter
        ' LoadFromCommand a single record
        Dim dbRecord As DbPcsPosPrinter = Nothing
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                If drReader.Read() Then dbRecord = New DbPcsPosPrinter(drReader)
            Finally
                drReader.Close()
            End Try
        End Using
        Return dbRecord
    End Function

    ''' <summary>
    ''' Builds one object per row with the fixed-order constructor, so the command must select the
    ''' nine columns in CreateSelect's order. No rows gives an empty list.
    ''' </summary>
    Protected Shared Function LoadFromCommandList(ByVal scCommand As SqlCommand) As List(Of DbPcsPosPrinter)
        ' Collect records
        Dim lstRecords As New List(Of DbPcsPosPrinter)()

        ' Do the command
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                While drReader.Read()
                    lstRecords.Add(New DbPcsPosPrinter(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using

        ' Return List
        Return lstRecords
    End Function

    ''' <summary>
    ''' Sets type and value together, so the parameter's type comes from sdtType and is not inferred
    ''' from the boxed value.
    ''' </summary>
    Protected Shared Function CreateParam(ByVal strName As String, ByVal sdtType As SqlDbType, ByVal objValue As Object) As SqlParameter
        Dim sqlParamReturn As New SqlParameter(strName, sdtType) With { _
         .Value = objValue _
        }
        Return sqlParamReturn
    End Function

    Protected Shared Function CreateCount(ByVal astrWhere As String(), ByVal aspParams As SqlParameter(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        ' Create the command
        Dim strSql As String = "SELECT COUNT(*)" & vbNewLine & "FROM " & "[PosPrinter]"
        If Not astrWhere Is Nothing AndAlso astrWhere.Length > 0 Then strSql &= vbNewLine & "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")"
        Dim cmdReturn As New SqlCommand(strSql, scConnection, stTransaction)
        cmdReturn.CommandTimeout = SQLTIMEOUT

        ' Prepare the command
        If Not aspParams Is Nothing AndAlso aspParams.Length > 0 Then cmdReturn.Parameters.AddRange(aspParams)

        ' Return it
        Return cmdReturn
    End Function

    ''' <summary>
    ''' Passes a limit of -1, which the overload treats as no TOP clause.
    ''' </summary>
    Protected Shared Function CreateSelect(ByVal astrWhere As String(), ByVal aspParams As SqlParameter(), ByVal astrSort As String(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' A negative limit selects all rows. Zero or more adds TOP (n), so 0 returns no rows and 5
    ''' returns at most five. Sort strings are raw SQL joined with commas, as in {"[Name]",
    ''' "[Device] DESC"}.
    ''' </summary>
    Protected Shared Function CreateSelect(ByVal astrWhere As String(), ByVal aspParams As SqlParameter(), ByVal astrSort As String(), ByVal intLimit As Integer, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        ' Create the command
        Dim strSql As String
        If intLimit < 0 Then
            strSql = "SELECT "
        Else
            strSql = "SELECT TOP (" & intLimit & ") "
        End If
        ' This column order is the one the positional reader constructor and EscapedSelectFields
        ' rely on.
        strSql &= "[PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active]" & vbNewLine & "FROM " & "[PosPrinter]"
        If Not astrWhere Is Nothing AndAlso astrWhere.Length > 0 Then strSql &= vbNewLine & "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")"
        If Not astrSort Is Nothing AndAlso astrSort.Length > 0 Then strSql &= vbNewLine & "ORDER BY " & String.Join(", ", astrSort)
        Dim cmdReturn As New SqlCommand(strSql, scConnection, stTransaction)
        cmdReturn.CommandTimeout = SQLTIMEOUT

        ' Prepare the command
        If Not aspParams Is Nothing AndAlso aspParams.Length > 0 Then cmdReturn.Parameters.AddRange(aspParams)

        ' Return it
        Return cmdReturn
    End Function

    ''' <summary>
    ''' Parameters are added in the order SetParamsInsert fills them by index, from 0 for the key to
    ''' 8 for Active. Reordering one list without the other would put values into the wrong columns.
    ''' </summary>
    Protected Shared Function CreateInsert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        ' Create the command
        Dim strSql As String = "INSERT INTO [PosPrinter] ([PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active])" & vbNewLine & "VALUES (@PosPrinterID, @Name, @ReceiptName, @Device, @PrinterType, @WidthChars, @FontSize, @CutDots, @Active)"
        Dim cmdReturn As New SqlCommand(strSql, scConnection, stTransaction) With { _
         .CommandTimeout = SQLTIMEOUT _
        }
        cmdReturn.Parameters.Add("@PosPrinterID", SqlDbType.UniqueIdentifier)
        cmdReturn.Parameters.Add("@Name", SqlDbType.NVarChar)
        cmdReturn.Parameters.Add("@ReceiptName", SqlDbType.VarChar)
        cmdReturn.Parameters.Add("@Device", SqlDbType.NVarChar)
        cmdReturn.Parameters.Add("@PrinterType", SqlDbType.Int)
        cmdReturn.Parameters.Add("@WidthChars", SqlDbType.Int)
        cmdReturn.Parameters.Add("@FontSize", SqlDbType.Float)
        cmdReturn.Parameters.Add("@CutDots", SqlDbType.Int)
        cmdReturn.Parameters.Add("@Active", SqlDbType.Bit)

        ' Return it
        Return cmdReturn
    End Function

    ''' <summary>
    ''' The key is first in the parameter list although it comes last in the SQL. SetParamsUpdate
    ''' writes by index with the key at 0, and SqlClient binds by name, so only the order relative
    ''' to SetParamsUpdate matters.
    ''' </summary>
    Protected Shared Function CreateUpdate(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        ' Create the command
        Dim strSql As String = "UPDATE [PosPrinter]" & vbNewLine & "SET [Name] = @Name, [ReceiptName] = @ReceiptName, [Device] = @Device, [PrinterType] = @PrinterType, [WidthChars] = @WidthChars, [FontSize] = @FontSize, [CutDots] = @CutDots, [Active] = @Active" & vbNewLine & "WHERE ([PosPrinterID] = @PosPrinterID)"
        Dim cmdReturn As New SqlCommand(strSql, scConnection, stTransaction) With { _
         .CommandTimeout = SQLTIMEOUT _
        }
        cmdReturn.Parameters.Add("@PosPrinterID", SqlDbType.UniqueIdentifier)
        cmdReturn.Parameters.Add("@Name", SqlDbType.NVarChar)
        cmdReturn.Parameters.Add("@ReceiptName", SqlDbType.VarChar)
        cmdReturn.Parameters.Add("@Device", SqlDbType.NVarChar)
        cmdReturn.Parameters.Add("@PrinterType", SqlDbType.Int)
        cmdReturn.Parameters.Add("@WidthChars", SqlDbType.Int)
        cmdReturn.Parameters.Add("@FontSize", SqlDbType.Float)
        cmdReturn.Parameters.Add("@CutDots", SqlDbType.Int)
        cmdReturn.Parameters.Add("@Active", SqlDbType.Bit)

        ' Return it
        Return cmdReturn
    End Function

    ''' <summary>
    ''' One key parameter, filled by SetParamsDelete at index 0.
    ''' </summary>
    Protected Shared Function CreateDelete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        ' Create the command
        Dim strSql As String = "DELETE FROM [PosPrinter]" & vbNewLine & "WHERE [PosPrinterID] = @PosPrinterID"
        Dim cmdReturn As New SqlCommand(strSql, scConnection, stTransaction) With { _
         .CommandTimeout = SQLTIMEOUT _
        }
        cmdReturn.Parameters.Add("@PosPrinterID", SqlDbType.UniqueIdentifier)

        ' Return it
        Return cmdReturn
    End Function

    ''' <summary>
    ''' Builds a batch that runs the MERGE, stores each action with the source row's __RecordIndex__
    ''' in a table variable, and selects that table back for ProcessMerge. The ON test counts equal
    ''' keys as a match and also treats two NULL keys as a match, instead of sending a NULL key to
    ''' NOT MATCHED. Each true flag adds one WHEN branch.
    ''' </summary>
    Protected Shared Function CreateBulkMerge(ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal astrPartitionFields As String(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        ' Create the command
        Dim strSql As String = "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbNewLine & "MERGE INTO [PosPrinter] AS d" & vbNewLine & "USING [#Source] AS s" & vbNewLine & "ON (((d.[PosPrinterID] IS NOT NULL AND s.[PosPrinterID] IS NOT NULL AND d.[PosPrinterID] = s.[PosPrinterID]) OR (d.[PosPrinterID] IS NULL AND s.[PosPrinterID] IS NULL)))" & vbNewLine
        ' Partition fields, escaped by EscapeSqlName, add equality tests that narrow a match to
        ' rows sharing those values. Both callers in this class pass Nothing, so no such tests are
        ' added there.
        If Not astrPartitionFields Is Nothing AndAlso astrPartitionFields.Length > 0 Then strSql &= "AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField) "d." & EscapeSqlName(strField) & " = s." & EscapeSqlName(strField)).ToArray()) & ")" & vbNewLine
        ' Inserts source rows whose key has no table row, whatever their modified bit.
        If blnInsert Then
            strSql &= "WHEN NOT MATCHED BY TARGET" & vbNewLine
            strSql &= "    THEN INSERT ([PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active])" & vbNewLine
            strSql &= "    VALUES (s.[PosPrinterID], s.[Name], s.[ReceiptName], s.[Device], s.[PrinterType], s.[WidthChars], s.[FontSize], s.[CutDots], s.[Active])" & vbNewLine
        End If
        ' Deletes table rows that have no source row. With partition fields, only table rows equal
        ' to the @-named values are eligible, so rows of other partitions stay.
        If blnDelete Then
            If Not astrPartitionFields Is Nothing AndAlso astrPartitionFields.Length > 0 Then
                strSql &= "WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField) "d." & EscapeSqlName(strField) & " = @" & strField).ToArray()) & ")" & vbNewLine
            Else
                strSql &= "WHEN NOT MATCHED BY SOURCE" & vbNewLine
            End If
            strSql &= "    THEN DELETE" & vbNewLine
        End If
        ' Updates a matched row only when the uploaded record was dirty, so clean records neither
        ' rewrite their row nor get counted.
        If blnUpdate Then
            strSql &= "WHEN MATCHED AND " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & vbNewLine
            strSql &= "    THEN UPDATE SET d.[Name] = s.[Name], d.[ReceiptName] = s.[ReceiptName], d.[Device] = s.[Device], d.[PrinterType] = s.[PrinterType], d.[WidthChars] = s.[WidthChars], d.[FontSize] = s.[FontSize], d.[CutDots] = s.[CutDots], d.[Active] = s.[Active]" & vbNewLine
        End If
        ' For rows removed by NOT MATCHED BY SOURCE no source row exists, so their __RecordIndex__
        ' comes back NULL; ProcessMerge reads only the action column.
        strSql &= "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbNewLine
        strSql &= "SELECT * FROM @Output"
        Dim cmdReturn As New SqlCommand(strSql, scConnection, stTransaction) With { _
         .CommandTimeout = SQLTIMEOUT _
        }

        ' Return it
        Return cmdReturn
    End Function

    ''' <summary>
    ''' Deletes every table row whose key equals one in [#Source], with the same NULL-aware test as
    ''' the merge. The join removes each matching table row once, even if its ID was uploaded twice.
    ''' </summary>
    Protected Shared Function CreateBulkDelete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        ' Create the command
        Dim strSql As String = "DELETE d" & vbNewLine & "FROM [PosPrinter] d" & vbNewLine & "INNER JOIN [#Source] s ON (((d.[PosPrinterID] IS NOT NULL AND s.[PosPrinterID] IS NOT NULL AND d.[PosPrinterID] = s.[PosPrinterID]) OR (d.[PosPrinterID] IS NULL AND s.[PosPrinterID] IS NULL)))"
        Dim cmdReturn As New SqlCommand(strSql, scConnection, stTransaction) With { _
         .CommandTimeout = SQLTIMEOUT _
        }

        ' Return it
        Return cmdReturn
    End Function

    ''' <summary>
    ''' Example: a]b becomes [a]]b]; doubling the bracket keeps it inside the quoted name.
    ''' </summary>
    Protected Shared Function EscapeSqlName(ByVal strName As String) As String
        Return "[" & strName.Replace("]", "]]") & "]"
    End Function

#End Region
    ' Members for Active 
    Public Shared Function LoadAllActive(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As List(Of DbPcsPosPrinter)
        ' Filters with a literal [Active] = 1, so rows holding 0 or NULL in that BIT column are
        ' left out. No Async form of this query is provided.
        Dim lstReturn As List(Of DbPcsPosPrinter)
        ' Do the query
        Using scCommand As SqlCommand = CreateSelect(New String() {"[Active] = 1"}, Nothing, Nothing, scConnection, stTransaction)
            lstReturn = LoadFromCommandList(scCommand)
        End Using
        Return lstReturn
    End Function

#Region "Constructors"
    ''' <summary>
    ''' A new object gets a random key and is flagged new but not dirty. Save still inserts it,
    ''' because the new flag is checked before the dirty one.
    ''' </summary>
    Public Sub New()
        m_gPosPrinterID = Guid.NewGuid()
        m_blnIsNew = True
    End Sub

    ''' <summary>
    ''' Reads columns by position 0 to 8, so it fits only CreateSelect's column order. A NULL in any
    ''' column makes its conversion throw. Both flags keep their default of False, so the object
    ''' counts as loaded and clean.
    ''' </summary>
    Protected Sub New(ByVal drReader As SqlDataReader)
        ' Copy from the datareader
        m_gPosPrinterID = CType(drReader(0), Guid)
        m_strName = CStr(drReader(1))
        m_strReceiptName = CStr(drReader(2))
        m_strDevice = CStr(drReader(3))
        m_intPrinterType = CInt(drReader(4))
        m_intWidthChars = CInt(drReader(5))
        m_dblFontSize = CDbl(drReader(6))
        m_intCutDots = CInt(drReader(7))
        m_blnActive = CBool(drReader(8))
    End Sub

    ''' <summary>
    ''' Reads only the columns Ordinals found, at whatever position they are. Fields with no column
    ''' keep their defaults, such as Guid.Empty for the key and Nothing for strings. Both flags stay
    ''' False, as with the other reader constructor.
    ''' </summary>
    Public Sub New(ByVal drReader As SqlDataReader, ByVal oOrdinals As Ordinals)
        ' Copy the fields present in the datareader
        If oOrdinals.FieldPosPrinterID > -1 Then m_gPosPrinterID = CType(drReader(oOrdinals.FieldPosPrinterID), Guid)
        If oOrdinals.FieldName > -1 Then m_strName = CStr(drReader(oOrdinals.FieldName))
        If oOrdinals.FieldReceiptName > -1 Then m_strReceiptName = CStr(drReader(oOrdinals.FieldReceiptName))
        If oOrdinals.FieldDevice > -1 Then m_strDevice = CStr(drReader(oOrdinals.FieldDevice))
        If oOrdinals.FieldPrinterType > -1 Then m_intPrinterType = CInt(drReader(oOrdinals.FieldPrinterType))
        If oOrdinals.FieldWidthChars > -1 Then m_intWidthChars = CInt(drReader(oOrdinals.FieldWidthChars))
        If oOrdinals.FieldFontSize > -1 Then m_dblFontSize = CDbl(drReader(oOrdinals.FieldFontSize))
        If oOrdinals.FieldCutDots > -1 Then m_intCutDots = CInt(drReader(oOrdinals.FieldCutDots))
        If oOrdinals.FieldActive > -1 Then m_blnActive = CBool(drReader(oOrdinals.FieldActive))
    End Sub

#End Region

#Region "Methods for Data Concurrency"
    ''' <summary>
    ''' Shared by all setters, so listeners get one event per actual change, with the property's
    ''' name.
    ''' </summary>
    Protected Sub RaisePropertyChanged(ByVal strPropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))
    End Sub

    ''' <summary>
    ''' Writes by index, so it depends on CreateInsert adding its parameters in this exact order.
    ''' </summary>
    Protected Sub SetParamsInsert(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_gPosPrinterID
        scCommand.Parameters(1).Value = m_strName
        scCommand.Parameters(2).Value = m_strReceiptName
        scCommand.Parameters(3).Value = m_strDevice
        scCommand.Parameters(4).Value = m_intPrinterType
        scCommand.Parameters(5).Value = m_intWidthChars
        scCommand.Parameters(6).Value = m_dblFontSize
        scCommand.Parameters(7).Value = m_intCutDots
        scCommand.Parameters(8).Value = m_blnActive
    End Sub

    ''' <summary>
    ''' Writes by index into CreateUpdate's list, where index 0 is the key used in the WHERE clause.
    ''' </summary>
    Protected Sub SetParamsUpdate(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_gPosPrinterID
        scCommand.Parameters(1).Value = m_strName
        scCommand.Parameters(2).Value = m_strReceiptName
        scCommand.Parameters(3).Value = m_strDevice
        scCommand.Parameters(4).Value = m_intPrinterType
        scCommand.Parameters(5).Value = m_intWidthChars
        scCommand.Parameters(6).Value = m_dblFontSize
        scCommand.Parameters(7).Value = m_intCutDots
        scCommand.Parameters(8).Value = m_blnActive
    End Sub

    Protected Sub SetParamsDelete(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_gPosPrinterID
    End Sub

    ''' <summary>
    ''' Writes by index into CreateBulkMergeTable's layout.
    ''' </summary>
    Protected Sub SetRowMerge(ByVal drRow As DataRow)
        drRow(0) = m_gPosPrinterID
        drRow(1) = m_strName
        drRow(2) = m_strReceiptName
        drRow(3) = m_strDevice
        drRow(4) = m_intPrinterType
        drRow(5) = m_intWidthChars
        drRow(6) = m_dblFontSize
        drRow(7) = m_intCutDots
        drRow(8) = m_blnActive
        ' Index 9 is the __MODIFIED__ column and takes the dirty flag. A new record that was never
        ' edited uploads 0, which only affects the update branch, since inserts ignore it.
        drRow(9) = m_blnIsDirty
    End Sub

    ''' <summary>
    ''' Only the key is needed for the join in CreateBulkDelete.
    ''' </summary>
    Protected Sub SetRowDelete(ByVal drRow As DataRow)
        drRow(0) = m_gPosPrinterID
    End Sub

#End Region

#Region "Public Shared Async Methods"
    ''' <summary>
    ''' Builds the same COUNT(*) command as GetCount and awaits the scalar before converting it.
    ''' </summary>
    Public Shared Async Function GetCountAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        ' Do the query
        Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return CInt(Await LoadFromScalarAsync(scCommand))
        End Using
    End Function

    ''' <summary>
    ''' Builds the same unfiltered select as LoadAll and awaits the reader loop.
    ''' </summary>
    Public Shared Async Function LoadAllAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of List(Of DbPcsPosPrinter))
        ' Do the query
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return Await LoadFromCommandListAsync(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Same typed parameter and same Nothing-on-no-match result as LoadByID.
    ''' </summary>
    Public Shared Async Function LoadByIDAsync(ByVal gPosPrinterID As Guid, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of DbPcsPosPrinter)
        ' Do the query
        Using scCommand As SqlCommand = CreateSelect(New String() {"[PosPrinterID] = @PosPrinterID"}, New SqlParameter() {CreateParam("@PosPrinterID", SqlDbType.UniqueIdentifier, gPosPrinterID)}, Nothing, scConnection, stTransaction)
            Return Await LoadFromCommandAsync(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Follows the same flag logic as Save. The flags change only after the awaited command
    ''' completes, so a faulted task leaves them set.
    ''' </summary>
    Public Async Function SaveAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task
        ' Save the record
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
    ''' Skips unsaved records as Delete does and leaves the flags unchanged.
    ''' </summary>
    Public Async Function DeleteAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task
        ' Delete the record
        If Not m_blnIsNew Then
            Using scCommand As SqlCommand = CreateDelete(scConnection, stTransaction)
                SetParamsDelete(scCommand)
                Await scCommand.ExecuteNonQueryAsync()
            End Using
        End If
    End Function

    ''' <summary>
    ''' Applies the same new-or-dirty filter as Save and then awaits the merge with delete disabled.
    ''' </summary>
    Public Shared Async Function SaveAsync(ByVal lstRecords As List(Of DbPcsPosPrinter), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
        Dim lstChanging As New LinkedList(Of DbPcsPosPrinter)()
        For Each dbRecord As DbPcsPosPrinter In lstRecords
            ' Check for records to be saved
            If (dbRecord.m_blnIsNew OrElse dbRecord.m_blnIsDirty) Then
                lstChanging.AddLast(dbRecord)
            End If
        Next
        Return Await BulkMergeAsync(lstChanging.ToArray(), True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Async form of Sync: an empty list here also deletes every table row.
    ''' </summary>
    Public Shared Async Function SyncAsync(ByVal lstRecords As List(Of DbPcsPosPrinter), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
        Return Await BulkMergeAsync(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Uploads keys and awaits the join delete, returning the number of rows removed.
    ''' </summary>
    Public Shared Async Function DeleteAsync(ByVal lstRecords As List(Of DbPcsPosPrinter), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        Return Await BulkDeleteAsync(lstRecords.ToArray(), scConnection, stTransaction)
    End Function

#End Region

#Region "Protected Shared Async Methods"
    ''' <summary>
    ''' Follows the same order and cleanup rule as BulkMerge. The drop in Finally calls the blocking
    ''' DropSourceTempTable.
    ''' </summary>
    Protected Shared Async Function BulkMergeAsync(ByVal atRecords As DbPcsPosPrinter(), ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Changes)
        Dim brvChanges As Changes
        Dim oException As Exception = Nothing

        ' Set up temp tables
        Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)

        Try
            ' Transfer data
            Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)

            ' Merge data
            Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                brvChanges = Await ProcessMergeAsync(atRecords, scMerge, scConnection, stTransaction)
            End Using
        Catch ex As Exception
            oException = ex
        Finally
            ' Drop temp tables
            If oException Is Nothing OrElse stTransaction Is Nothing Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try
        If Not oException Is Nothing Then Throw oException

        ' Reset modification flag
        For Each dbRecord As DbPcsPosPrinter In atRecords
            ' Records are marked clean only after the merge and the drop have both completed
            ' without error.
            dbRecord.m_blnIsNew = False
            dbRecord.m_blnIsDirty = False
        Next

        ' Return changes
        Return brvChanges
    End Function

    ''' <summary>
    ''' Follows the same steps and skip-the-drop rule as BulkDelete. The bulk copy and the delete
    ''' are awaited, while the drop in Finally is blocking.
    ''' </summary>
    Protected Shared Async Function BulkDeleteAsync(ByVal atRecords As DbPcsPosPrinter(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Integer)
        Dim intAffected As Integer

        Dim oException As Exception = Nothing

        ' Set up temp tables
        Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)

        Try
            ' Transfer data
            Using dtUpload As DataTable = CreateBulkDeleteTable()
                ' Add records to table
                Dim drRow As DataRow
                For Each dbRecord As DbPcsPosPrinter In atRecords
                    drRow = dtUpload.NewRow()
                    dbRecord.SetRowDelete(drRow)
                    dtUpload.Rows.Add(drRow)
                Next

                ' Upload data
                Using bcCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    bcCopy.DestinationTableName = "#Source"
                    For Each dcColumn As DataColumn In dtUpload.Columns
                        bcCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                    Next
                    Await bcCopy.WriteToServerAsync(dtUpload)
                End Using
            End Using

            ' Merge data
            Using scMerge As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                intAffected = Await scMerge.ExecuteNonQueryAsync()
            End Using
        Catch ex As Exception
            oException = ex
        Finally
            ' Drop temp tables
            If oException Is Nothing OrElse stTransaction Is Nothing Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try
        If Not oException Is Nothing Then Throw oException

        Return intAffected
    End Function

    ''' <summary>
    ''' Counts rows by action exactly as ProcessMerge does, awaiting each read.
    ''' </summary>
    Protected Shared Async Function ProcessMergeAsync(ByVal atRecords As DbPcsPosPrinter(), ByVal scMerge As SqlCommand, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Changes)
        ' Merge Data
        Dim intInserted As Integer = 0
        Dim intUpdated As Integer = 0
        Dim intDeleted As Integer = 0
        ' Execute inserts, updates or deletes
        Using drMerge As SqlDataReader = Await scMerge.ExecuteReaderAsync()
            Try
                While Await drMerge.ReadAsync()
                    ' Upper-case action names are lowered so that the cases match; unknown values
                    ' are ignored.
                    Select Case CStr(drMerge(0)).ToLowerInvariant()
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

        ' Save return
        Return (New Changes(intInserted, intUpdated, intDeleted))
    End Function

    ''' <summary>
    ''' Fills the same DataTable layout as UploadMergeRecordsToTemp and awaits the bulk copy to
    ''' [#Source].
    ''' </summary>
    Protected Shared Async Function UploadMergeRecordsToTempAsync(ByVal atRecords As DbPcsPosPrinter(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        ' Upload data
        Using dtUpload As DataTable = CreateBulkMergeTable()
            Dim drRow As DataRow

            ' Add records to table
            For Each dbRecord As DbPcsPosPrinter In atRecords
                drRow = dtUpload.NewRow()
                dbRecord.SetRowMerge(drRow)
                dtUpload.Rows.Add(drRow)
            Next

            ' Upload data
            Using bcCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                bcCopy.DestinationTableName = "#Source"
                For Each dcColumn As DataColumn In dtUpload.Columns
                    bcCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                Next
                Await bcCopy.WriteToServerAsync(dtUpload)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Creates the same [#Source] layout as CreateMergeSourceTempTable, and fails in the same way
    ''' if the table already exists in the session.
    ''' </summary>
    Protected Shared Async Function CreateMergeSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        ' Setup sql
        Dim strSql As String = "CREATE TABLE [#Source] ([PosPrinterID] UNIQUEIDENTIFIER, [Name] NVARCHAR(MAX), [ReceiptName] VARCHAR(MAX), [Device] NVARCHAR(MAX), [PrinterType] INT, [WidthChars] INT, [FontSize] FLOAT, [CutDots] INT, [Active] BIT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"

        ' Do the command
        Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Creates the one-column key table used by BulkDeleteAsync.
    ''' </summary>
    Protected Shared Async Function CreateDeleteSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        ' Setup sql
        Dim strSql As String = "CREATE TABLE [#Source] ([PosPrinterID] UNIQUEIDENTIFIER)"

        ' Do the command
        Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Awaited form of DropSourceTempTable.
    ''' </summary>
    Protected Shared Async Function DropSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        ' Setup sql
        Dim strSql As String = "DROP TABLE [#Source]"

        ' Do the command
        Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Yields Nothing when the query returns no rows, as LoadFromScalar does.
    ''' </summary>
    Protected Shared Async Function LoadFromScalarAsync(ByVal scCommand As SqlCommand) As Task(Of Object)
        Return Await scCommand.ExecuteScalarAsync()
    End Function

    ''' <summary>
    ''' Reads at most one row, through the positional constructor.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandAsync(ByVal scCommand As SqlCommand) As Task(Of DbPcsPosPrinter)
        ' LoadFromCommand a single record
        Dim dbRecord As DbPcsPosPrinter = Nothing
        Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync()
            Try
                If Await drReader.ReadAsync() Then dbRecord = New DbPcsPosPrinter(drReader)
            Finally
                drReader.Close()
            End Try
        End Using
        Return dbRecord
    End Function

    ''' <summary>
    ''' Builds one object per row with the positional constructor. No rows gives an empty list.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandListAsync(ByVal scCommand As SqlCommand) As Task(Of List(Of DbPcsPosPrinter))
        ' Collect records
        Dim lstRecords As New List(Of DbPcsPosPrinter)()

        ' Do the command
        Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync()
            Try
                While Await drReader.ReadAsync()
                    lstRecords.Add(New DbPcsPosPrinter(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using

        ' Return List
        Return lstRecords
    End Function

#End Region


    ''' <summary>
    ''' Counts of merge outcomes that the bulk save and sync methods return.
    ''' </summary>
    Public Structure Changes
        ''' <summary>
        ''' Total is computed once in the constructor, so changing a field afterwards does not
        ''' update it.
        ''' </summary>
        Public Total, Inserted, Updated, Deleted As Integer

        ''' <summary>
        ''' Example: New Changes(2, 1, 0) gives Inserted 2, Updated 1, Deleted 0 and Total 3.
        ''' </summary>
        Public Sub New(ByVal intInserted As Integer, ByVal intUpdated As Integer, ByVal intDeleted As Integer)
            Total = intInserted + intUpdated + intDeleted
            Me.Inserted = intInserted
            Me.Updated = intUpdated
            Me.Deleted = intDeleted
        End Sub
    End Structure

    ''' <summary>
    ''' Finds each column by name once, ignoring case and with an optional prefix, so the second
    ''' reader constructor can read reordered or joined result sets. A column not found gets -1,
    ''' which that constructor skips. If two columns share a name, the first one wins.
    ''' </summary>
    Public NotInheritable Class Ordinals
        Public FieldPosPrinterID, FieldName, FieldReceiptName, FieldDevice, FieldPrinterType, FieldWidthChars, FieldFontSize, FieldCutDots, FieldActive As Integer

        ''' <summary>
        ''' Reuse one instance for every row of the same reader, since ordinals do not change
        ''' between rows.
        ''' </summary>
        Public Sub New(ByVal drReader As SqlDataReader, Optional ByVal strFieldPrefix As String = Nothing)
            ' Get ordinals
            Dim lstFields As List(Of String) = New List(Of String)()
            For intOrdinal As Integer = 0 To drReader.FieldCount - 1
                lstFields.Add(drReader.GetName(intOrdinal).ToLower())
            Next
            ' A Nothing prefix counts as none. With prefix "p_", this looks for a column named
            ' p_posprinterid in any case.
            FieldPosPrinterID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "PosPrinterID").ToLower())
            FieldName = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "Name").ToLower())
            FieldReceiptName = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "ReceiptName").ToLower())
            FieldDevice = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "Device").ToLower())
            FieldPrinterType = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "PrinterType").ToLower())
            FieldWidthChars = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "WidthChars").ToLower())
            FieldFontSize = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "FontSize").ToLower())
            FieldCutDots = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "CutDots").ToLower())
            FieldActive = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "Active").ToLower())
        End Sub
    End Class

    ''' <summary>
    ''' Bracketed names in the same order as CreateSelect's column list, so a SELECT built from them
    ''' can be read by the positional reader constructor.
    ''' </summary>
    Public Shared ReadOnly EscapedSelectFields As String() = {"[PosPrinterID]", "[Name]", "[ReceiptName]", "[Device]", "[PrinterType]", "[WidthChars]", "[FontSize]", "[CutDots]", "[Active]"}
End Class
