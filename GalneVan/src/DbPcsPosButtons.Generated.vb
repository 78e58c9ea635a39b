' Maps rows of the PosButtons SQL Server table (an ID, X and Y integers and an action string) onto
' objects and writes them back, each object tracking whether it is new or has changed since it was
' loaded. Loads build their SQL through CreateSelect or CreateCount and turn reader rows into
' objects. Single-record Save and Delete run parameterised INSERT, UPDATE or DELETE statements,
' and the Set helpers fill those parameters by position. Collection Save, Sync and Delete instead
' bulk-copy records into a connection-scoped temp table named #Source and run one MERGE or joined
' DELETE against it, so that table must exist before the upload and is dropped afterwards on the
' same connection. Each public load, save, sync and delete method has an Async twin that follows
' the same steps with awaited calls.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Data.SqlClient

''' <summary>
''' One instance stands for one PosButtons row; the two flags below decide whether Save inserts,
''' updates or does nothing.
''' </summary>
Public Class DbPcsPosButtons
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' CommandTimeout is in seconds, so this is 30 s. SqlBulkCopy does not
    ''' use it and keeps its own BulkCopyTimeout.
    ''' </summary>
    Public Const SQLTIMEOUT As Integer = 30

    ''' <summary>
    ''' Name of the extra bit column sent with each bulk-merged row; the MERGE updates only matched
    ''' rows whose value here is 1.
    ''' </summary>
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

#Region " Properties "

    ''' <summary>
    ''' Backing values in table column order: ID, X, Y, action. A Nothing action is written as NULL.
    ''' </summary>
    Private m_gPosButtonID As Guid
    Private m_intPosButtonX As Integer
    Private m_intPosButtonY As Integer
    Private m_strPosButtonAction As String

    ''' <summary>
    ''' True only for objects made by the parameterless constructor until a save succeeds;
    ''' reader-built objects start with both flags False.
    ''' </summary>
    Private m_blnIsNew As Boolean
    Private m_blnIsDirty As Boolean

#End Region

#Region " Constructors "

    ''' <summary>
    ''' A fresh object gets a new random Guid and counts as new, so its first Save inserts rather
    ''' than updates.
    ''' </summary>
    Public Sub New()
        m_gPosButtonID = System.Guid.NewGuid()
        m_blnIsNew = True
    End Sub

    ''' <summary>
    ''' Reads by fixed position 0 to 3, which matches the column order CreateSelect emits from
    ''' EscapedSelectFields; any query fed here must keep that order.
    ''' </summary>
    Protected Sub New(drReader As SqlDataReader)
        m_gPosButtonID = If(drReader(0) Is Nothing, Nothing, CType(drReader(0), Guid))
        m_intPosButtonX = drReader(1)
        m_intPosButtonY = drReader(2)
        ' A database NULL in the action column becomes Nothing rather than DBNull.
        m_strPosButtonAction = If(drReader.IsDBNull(3), Nothing, drReader(3))
    End Sub

    ''' <summary>
    ''' Reads only the columns that Ordinals located; a column at -1 is skipped and its field keeps
    ''' the type default (Guid.Empty, 0 or Nothing).
    ''' </summary>
    Public Sub New(drReader As SqlDataReader, oOrdinals As Ordinals)
        If oOrdinals.FieldPosButtonID > -1 Then
            m_gPosButtonID = If(drReader(oOrdinals.FieldPosButtonID) Is Nothing, Nothing, CType(drReader(oOrdinals.FieldPosButtonID), Guid))
        End If
        If oOrdinals.FieldPosButtonX > -1 Then
            m_intPosButtonX = drReader(oOrdinals.FieldPosButtonX)
        End If
        If oOrdinals.FieldPosButtonY > -1 Then
            m_intPosButtonY = drReader(oOrdinals.FieldPosButtonY)
        End If
        If oOrdinals.FieldPosButtonAction > -1 Then
            m_strPosButtonAction = If(drReader.IsDBNull(oOrdinals.FieldPosButtonAction), Nothing, drReader(oOrdinals.FieldPosButtonAction))
        End If
    End Sub

#End Region

#Region " INotifyPropertyChanged Members "

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Shared by all the property setters, which raise it only when the value really changed.
    ''' </summary>
    Protected Sub RaisePropertyChanged(strPropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))
    End Sub

#End Region

#Region " Public Properties "

    Public Property PosButtonID As Guid
        Get
            Return m_gPosButtonID
        End Get
        Set(value As Guid)
            ' Changing the ID raises PropertyChanged but does not set the dirty flag, unlike the
            ' other three setters.
            If Not Object.Equals(m_gPosButtonID, value) Then
                m_gPosButtonID = value
                RaisePropertyChanged("PosButtonID")
            End If
        End Set
    End Property

    Public Property PosButtonX As Integer
        Get
            Return m_intPosButtonX
        End Get
        Set(value As Integer)
            If Not Object.Equals(m_intPosButtonX, value) Then
                m_intPosButtonX = value
                ' Marking dirty here is what makes a later Save run an UPDATE for a record that is
                ' not new.
                m_blnIsDirty = True
                RaisePropertyChanged("PosButtonX")
            End If
        End Set
    End Property


    Public Property PosButtonY As Integer
        Get
            Return m_intPosButtonY
        End Get
        Set(value As Integer)
            If Not Object.Equals(m_intPosButtonY, value) Then
                m_intPosButtonY = value
                m_blnIsDirty = True
                RaisePropertyChanged("PosButtonY")
            End If
        End Set
    End Property


    Public Property PosButtonAction As String
        Get
            Return m_strPosButtonAction
        End Get
        Set(value As String)
            If Not Object.Equals(m_strPosButtonAction, value) Then
                m_strPosButtonAction = value
                m_blnIsDirty = True
                RaisePropertyChanged("PosButtonAction")
            End If
        End Set
    End Property


#End Region

#Region " Save Methods "

    Protected Sub SetParamsInsert(scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_gPosButtonID
        scCommand.Parameters(1).Value = m_intPosButtonX
        scCommand.Parameters(2).Value = m_intPosButtonY
        ' CObj lets both branches share the Object type; a Nothing action goes to the server as
        ' NULL.
        scCommand.Parameters(3).Value = If(m_strPosButtonAction Is Nothing, DBNull.Value, CObj(m_strPosButtonAction))
    End Sub

    ''' <summary>
    ''' CreateUpdate adds its parameters in the same order as CreateInsert, so the same positions
    ''' apply even though the ID appears in the WHERE clause.
    ''' </summary>
    Protected Sub SetParamsUpdate(scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_gPosButtonID
        scCommand.Parameters(1).Value = m_intPosButtonX
        scCommand.Parameters(2).Value = m_intPosButtonY
        scCommand.Parameters(3).Value = If(m_strPosButtonAction Is Nothing, DBNull.Value, CObj(m_strPosButtonAction))
    End Sub

    ''' <summary>
    ''' The delete command has a single parameter, the ID at index 0.
    ''' </summary>
    Protected Sub SetParamsDelete(scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_gPosButtonID
    End Sub

    ''' <summary>
    ''' Writes by column index into a row from CreateBulkMergeTable; indices 0 to 4 follow that
    ''' table's column order, with the modified flag last.
    ''' </summary>
    Protected Sub SetRowMerge(drRow As DataRow)
        drRow(0) = m_gPosButtonID
        drRow(1) = m_intPosButtonX
        drRow(2) = m_intPosButtonY
        drRow(3) = If(m_strPosButtonAction Is Nothing, DBNull.Value, CObj(m_strPosButtonAction))
        ' Carries the dirty flag to the server; a new record that was never edited sends False
        ' here, yet it is still inserted because inserts ignore the flag.
        drRow(4) = m_blnIsDirty
    End Sub

    Protected Sub SetRowDelete(drRow As DataRow)
        drRow(0) = m_gPosButtonID
    End Sub

#End Region

#Region " Helper Structures "

    ''' <summary>
    ''' Counts returned by the bulk merge, one per MERGE output row.
    ''' </summary>
    Public Structure Changes

        Public Total As Integer
        Public Inserted As Integer
        Public Updated As Integer
        Public Deleted As Integer

        ''' <summary>
        ''' Total is the sum of the three counts; for example (2, 1, 0) gives Total 3.
        ''' </summary>
        Public Sub New(intInserted As Integer, intUpdated As Integer, intDeleted As Integer)
            Total = intInserted + intUpdated + intDeleted

            Inserted = intInserted
            Updated = intUpdated
            Deleted = intDeleted
        End Sub

    End Structure

    ''' <summary>
    ''' Column positions looked up by name once per reader, so reader-built objects can take their
    ''' columns from any position, or do without some.
    ''' </summary>
    Public NotInheritable Class Ordinals
        Public FieldPosButtonID As Integer
        Public FieldPosButtonX As Integer
        Public FieldPosButtonY As Integer
        Public FieldPosButtonAction As Integer

        ''' <summary>
        ''' Matching is case-insensitive. With prefix "b", the ID is looked for as a column named
        ''' "bposbuttonid"; a column that is not found gives -1.
        ''' </summary>
        Public Sub New(drReader As SqlDataReader, Optional strFieldPrefix As String = Nothing)
            Dim lstFields As New List(Of String)

            For I As Integer = 0 To drReader.FieldCount - 1
                ' Names are lower-cased here and the searched names below are lower-cased too, so
                ' "POSBUTTONX" and "PosButtonX" both match.
                lstFields.Add(drReader.GetName(I).ToLower)
            Next

            ' IndexOf returns the first match, so with duplicate column names the earliest
            ' position is used.
            FieldPosButtonID = lstFields.IndexOf((strFieldPrefix & "PosButtonID").ToLower)
            FieldPosButtonX = lstFields.IndexOf((strFieldPrefix & "PosButtonX").ToLower)
            FieldPosButtonY = lstFields.IndexOf((strFieldPrefix & "PosButtonY").ToLower)
            FieldPosButtonAction = lstFields.IndexOf((strFieldPrefix & "PosButtonAction").ToLower)
        End Sub

    End Class

    ''' <summary>
    ''' Bracket-escaped column list in the order the fixed-position reader constructor expects.
    ''' </summary>
    Public Shared ReadOnly EscapedSelectFields As String() = {
        "[PosButtonID]",
        "[PosButtonX]",
        "[PosButtonY]",
        "[PosButtonAction]"
    }

#End Region

#Region " GetCount Method "

    ''' <summary>
    ''' Counts every row in the table; no filter is passed to CreateCount.
    ''' </summary>
    Public Shared Function GetCount(
            scConnection As SqlConnection,
            Optional stTransaction As SqlTransaction = Nothing) As Integer

        Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            ' The COUNT(*) scalar is converted to Integer.
            Return CType(LoadFromScalar(scCommand), Integer)
        End Using
    End Function

#End Region

#Region " LoadAll Method "

    ''' <summary>
    ''' Returns every row, unsorted, as objects that are neither new nor dirty; an empty table gives
    ''' an empty list.
    ''' </summary>
    Public Shared Function LoadAll(
            scConnection As SqlConnection,
            Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsPosButtons)

        Using scCommand As SqlCommand = CreateSelect(
                Nothing, Nothing, Nothing,
                scConnection, stTransaction)

            Return LoadFromCommandList(scCommand)
        End Using
    End Function


#End Region

#Region " LoadByID Method "

    ''' <summary>
    ''' The ID travels as a typed UniqueIdentifier parameter rather than being put into the SQL
    ''' text.
    ''' </summary>
    Public Shared Function LoadByID(gPosButtonID As Guid, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As DbPcsPosButtons

        Using scCommand As SqlCommand = CreateSelect(
                New String() {"[PosButtonID] = @PosButtonID"},
                New SqlParameter() {
                CreateParam("@PosButtonID", SqlDbType.UniqueIdentifier, gPosButtonID)
            },
                Nothing,
                scConnection, stTransaction)

            ' Gives Nothing when no row has that ID.
            Return LoadFromCommand(scCommand)
        End Using
    End Function


#End Region

#Region " Save Method "

    ''' <summary>
    ''' Chooses one statement from the flags: INSERT for a new record, UPDATE for a changed stored
    ''' record, and nothing for an unchanged stored record.
    ''' </summary>
    Public Sub Save(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing)

        If m_blnIsNew Then
            Using scInsert As SqlCommand = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scInsert)
                scInsert.ExecuteNonQuery()
                ' Flags are cleared only after ExecuteNonQuery returns, so if it throws, the
                ' record keeps its state and a retry runs the same statement.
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

#End Region

#Region " Delete Method "

    ''' <summary>
    ''' Deletes by ID; the object's flags are left as they were.
    ''' </summary>
    Public Sub Delete(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing)

        ' A record that was never saved has no row yet, so no command is sent.
        If Not m_blnIsNew Then
            Using scDelete As SqlCommand = CreateDelete(scConnection, stTransaction)
                SetParamsDelete(scDelete)
                scDelete.ExecuteNonQuery()
            End Using
        End If
    End Sub

#End Region

#Region " Save Collection Method "

    ''' <summary>
    ''' Only new or dirty records are uploaded; unchanged ones are left out of the merge, and their
    ''' flags stay as they were.
    ''' </summary>
    Public Shared Function Save(lstRecords As List(Of DbPcsPosButtons),
            scConnection As SqlConnection,
            Optional stTransaction As SqlTransaction = Nothing) As Changes

        Dim llChanges As New LinkedList(Of DbPcsPosButtons)

        For Each rrRecord As DbPcsPosButtons In lstRecords
            ' Private fields of other instances are reachable here because this is the same class.
            If rrRecord.m_blnIsNew OrElse rrRecord.m_blnIsDirty Then
                llChanges.AddLast(rrRecord)
            End If
        Next

        ' Insert and update are enabled and delete is off, so table rows missing from the list
        ' stay untouched.
        Return BulkMerge(llChanges.ToArray, True, True, False, scConnection, stTransaction)
    End Function

#End Region

#Region " Sync Collection Method "

    ''' <summary>
    ''' Makes the table match the list: every record is uploaded, rows whose ID is absent from the
    ''' list are deleted, unknown IDs are inserted, and matched rows are updated only when they are
    ''' flagged as modified.
    ''' </summary>
    Public Shared Function Sync(lstRecords As List(Of DbPcsPosButtons),
            scConnection As SqlConnection,
            Optional stTransaction As SqlTransaction = Nothing) As Changes

        ' With no partition fields passed to the merge, the delete clause covers every table row
        ' not present in #Source.
        Return BulkMerge(lstRecords.ToArray, True, True, True, scConnection, stTransaction)
    End Function

#End Region

#Region " Delete Collection Method "

    ''' <summary>
    ''' Deletes by ID in one statement and returns the number of table rows removed, which can be
    ''' lower than the list size if some IDs are absent.
    ''' </summary>
    Public Shared Function Delete(lstRecords As List(Of DbPcsPosButtons),
            scConnection As SqlConnection,
            Optional stTransaction As SqlTransaction = Nothing) As Integer

        ' Records are sent whatever their flags, including new ones with no stored row.
        Return BulkDelete(lstRecords.ToArray, scConnection, stTransaction)
    End Function

#End Region

#Region " Bulk Helpers "

    ''' <summary>
    ''' Steps must run in this order: create #Source, bulk-copy the records into it, run the MERGE
    ''' and count its output, then drop #Source.
    ''' </summary>
    Protected Shared Function BulkMerge(atRecords() As DbPcsPosButtons, blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As Changes

        Dim result As Changes
        Dim exError As Exception = Nothing

        ' Created outside the Try, so if the CREATE fails nothing is dropped and the exception
        ' reaches the caller directly.
        CreateMergeSourceTempTable(scConnection, stTransaction)

        Try
            UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)

            Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                result = ProcessMerge(atRecords, scMerge, scConnection, stTransaction)
            End Using
        Catch ex As Exception
            exError = ex
        Finally
            ' Without a transaction the table is always dropped, even after an error; inside a
            ' transaction it is dropped only on success, so after a failure #Source stays in place
            ' for the caller's rollback or connection handling.
            If (exError Is Nothing) OrElse (stTransaction Is Nothing) Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try

        ' The failure is raised only after the cleanup decision above has been made.
        If exError IsNot Nothing Then
            Throw exError
        End If

        ' Every record passed in is marked saved, including ones the MERGE left alone; the Save
        ' collection path passes only new or dirty records here.
        For Each rrRecord As DbPcsPosButtons In atRecords
            rrRecord.m_blnIsNew = False
            rrRecord.m_blnIsDirty = False
        Next

        Return result
    End Function

    ''' <summary>
    ''' Same temp-table pattern as BulkMerge, but #Source holds only IDs and the delete is a join
    ''' rather than a MERGE.
    ''' </summary>
    Protected Shared Function BulkDelete(atRecords() As DbPcsPosButtons, scConnection As SqlConnection, stTransaction As SqlTransaction) As Integer

        Dim exError As Exception = Nothing

        CreateDeleteSourceTempTable(scConnection, stTransaction)

        Try
            ' Rows are built in memory first and then sent in one bulk copy.
            Using dtSource As DataTable = CreateBulkDeleteTable()
                For Each rrRecord As DbPcsPosButtons In atRecords
                    Dim drRow As DataRow = dtSource.NewRow

                    rrRecord.SetRowDelete(drRow)
                    dtSource.Rows.Add(drRow)
                Next

                ' The bulk copy is passed the same connection and transaction, so it writes to the
                ' #Source created above.
                Using sbCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    sbCopy.DestinationTableName = "#Source"

                    For Each dcColumn As DataColumn In dtSource.Columns
                        ' Columns are mapped by name, which keeps the upload independent of column
                        ' positions in #Source.
                        sbCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                    Next

                    sbCopy.WriteToServer(dtSource)
                End Using
            End Using

            ' Its row count is returned from inside the Try; the Finally still drops #Source
            ' before the value reaches the caller.
            Using scMerge As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                Return scMerge.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            exError = ex
        Finally
            ' Same rule as in BulkMerge: always drop without a transaction, and within one drop
            ' only on success.
            If (exError Is Nothing) OrElse (stTransaction Is Nothing) Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try

        If exError IsNot Nothing Then
            Throw exError
        End If
    End Function

    ''' <summary>
    ''' Counts rows by their MERGE action text. For example, one new and one dirty record in a Save
    ''' give "INSERT" and "UPDATE", so the result is Changes(1, 1, 0) with Total 2.
    ''' </summary>
    Protected Shared Function ProcessMerge(atRecords() As DbPcsPosButtons, scMerge As SqlCommand, scConnection As SqlConnection, stTransaction As SqlTransaction) As Changes

        Dim intInsert As Integer, intUpdate As Integer, intDelete As Integer

        Using drMerge As SqlDataReader = scMerge.ExecuteReader()
            Try
                Do While drMerge.Read
                    ' Lower-casing makes the match independent of the case of the $action text;
                    ' any other value is not counted.
                    Select Case CStr(drMerge(0)).ToLowerInvariant
                        Case "insert"
                            intInsert += 1
                        Case "update"
                            intUpdate += 1
                        Case "delete"
                            intDelete += 1
                    End Select
                Loop
            Finally
                drMerge.Close()
            End Try
        End Using

        ' A matched record whose modified flag is 0 produces no output row, so it is not counted.
        Return New Changes(intInsert, intUpdate, intDelete)
    End Function

    ''' <summary>
    ''' Turns records into rows via SetRowMerge and bulk-copies them into #Source; the identity
    ''' column __RecordIndex__ is not mapped, so the server fills it in starting at 0.
    ''' </summary>
    Protected Shared Sub UploadMergeRecordsToTemp(atRecords() As DbPcsPosButtons, scConnection As SqlConnection, stTransaction As SqlTransaction)

        Using dtSource As DataTable = CreateBulkMergeTable()
            For Each rrRecord As DbPcsPosButtons In atRecords
                Dim drRow As DataRow = dtSource.NewRow

                rrRecord.SetRowMerge(drRow)
                dtSource.Rows.Add(drRow)
            Next

            ' SqlBulkCopy writes rows with the connection and transaction passed in, so #Source
            ' must already exist on that connection.
            Using sbCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                sbCopy.DestinationTableName = "#Source"

                For Each dcColumn As DataColumn In dtSource.Columns
                    sbCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                Next

                sbCopy.WriteToServer(dtSource)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Column names and types must match CreateBulkMergeTable, because the bulk copy maps columns
    ''' by name; __MODIFIED__ is NOT NULL, so every uploaded row must carry a flag value.
    ''' </summary>
    Protected Shared Sub CreateMergeSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
        Dim strCommand As String =
                "CREATE TABLE [#Source] ([PosButtonID] UNIQUEIDENTIFIER, [PosButtonX] INT, [PosButtonY] INT, [PosButtonAction] VARCHAR(MAX), [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"

        Using scCommand As New SqlCommand(strCommand, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Holds only the IDs used by the join in CreateBulkDelete.
    ''' </summary>
    Protected Shared Sub CreateDeleteSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
        Dim strCommand As String =
                "CREATE TABLE [#Source] ([PosButtonID] UNIQUEIDENTIFIER)"

        Using scCommand As New SqlCommand(strCommand, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Both bulk paths call this on the same connection that created #Source, since a # table is
    ''' visible only to its own session.
    ''' </summary>
    Protected Shared Sub DropSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
        Dim strCommand As String = "DROP TABLE [#Source]"

        Using scCommand As New SqlCommand(strCommand, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Column order here must match the indices used by SetRowMerge: ID, X, Y, action, then the
    ''' modified flag.
    ''' </summary>
    Protected Shared Function CreateBulkMergeTable() As DataTable
        Dim dtTable As New DataTable("PosButtons")

        dtTable.Columns.Add("PosButtonID", GetType(Guid))
        dtTable.Columns.Add("PosButtonX", GetType(Integer))
        dtTable.Columns.Add("PosButtonY", GetType(Integer))
        dtTable.Columns.Add("PosButtonAction", GetType(String))
        ' The column name is the same constant the MERGE tests for 1, so both sides refer to one
        ' name.
        dtTable.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))

        Return dtTable
    End Function

    ''' <summary>
    ''' A single ID column, filled by SetRowDelete.
    ''' </summary>
    Protected Shared Function CreateBulkDeleteTable() As DataTable
        Dim dtTable As New DataTable("PosButtons")

        dtTable.Columns.Add("PosButtonID", GetType(Guid))

        Return dtTable
    End Function

#End Region

#Region " Load Helpers "

    ''' <summary>
    ''' Returns the first column of the first row, or Nothing if there are no rows.
    ''' </summary>
    Protected Shared Function LoadFromScalar(scCommand As SqlCommand) As Object
        Return scCommand.ExecuteScalar
    End Function

    ''' <summary>
    ''' Reads at most one row; any further rows are ignored.
    ''' </summary>
    Protected Shared Function LoadFromCommand(scCommand As SqlCommand) As DbPcsPosButtons
        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                If drReader.Read Then
                    ' Uses the fixed-position constructor, so the command must select the columns
                    ' in EscapedSelectFields order.
                    Return New DbPcsPosButtons(drReader)
                End If
            Finally
                drReader.Close()
            End Try
        End Using

        ' Reached only when the reader returned no row.
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds one object per row, in the order the server sends them.
    ''' </summary>
    Protected Shared Function LoadFromCommandList(scCommand As SqlCommand) As List(Of DbPcsPosButtons)
        Dim lstRecords As New List(Of DbPcsPosButtons)

        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                Do While drReader.Read
                    lstRecords.Add(New DbPcsPosButtons(drReader))
                Loop
            Finally
                drReader.Close()
            End Try
        End Using

        Return lstRecords
    End Function

#End Region

#Region " Query Helpers "

    ''' <summary>
    ''' Sets the value on the parameter so the caller can pass it into CreateSelect in one
    ''' expression.
    ''' </summary>
    Protected Shared Function CreateParam(strName As String, sdtType As SqlDbType, objValue As Object) As SqlParameter
        Return New SqlParameter(strName, sdtType) With {.Value = objValue}
    End Function

    ''' <summary>
    ''' Filters are ANDed together the same way as in CreateSelect; every caller shown passes none,
    ''' which counts the whole table.
    ''' </summary>
    Protected Shared Function CreateCount(astrWhere() As String, aspParams() As SqlParameter, scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strCommand As String =
                "SELECT COUNT(*)" & vbCrLf &
                "FROM [PosButtons]"

        If (astrWhere IsNot Nothing) AndAlso (astrWhere.Length > 0) Then
            ' Each clause gets its own brackets, so {"a", "b"} becomes "WHERE (a)" followed by
            ' "AND (b)" on the next line, and an OR inside one clause cannot leak into another.
            strCommand &= vbCrLf & "WHERE (" & String.Join(")" & vbCrLf & "AND (", astrWhere) & ")"
        End If

        Dim scCommand As New SqlCommand(strCommand, scConnection, stTransaction)

        scCommand.CommandTimeout = SQLTIMEOUT

        If (aspParams IsNot Nothing) AndAlso (aspParams.Length > 0) Then
            scCommand.Parameters.AddRange(aspParams)
        End If

        Return scCommand
    End Function

    ''' <summary>
    ''' A limit of -1 means no TOP clause.
    ''' </summary>
    Protected Shared Function CreateSelect(
            astrWhere() As String,
            aspParams() As SqlParameter,
            astrSort() As String,
            scConnection As SqlConnection,
            stTransaction As SqlTransaction) As SqlCommand
        Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)
    End Function


    ''' <summary>
    ''' WHERE and ORDER BY text is inserted as given, so values must come through aspParams and not
    ''' be concatenated into the clauses.
    ''' </summary>
    Protected Shared Function CreateSelect(
            astrWhere() As String,
            aspParams() As SqlParameter,
            astrSort() As String,
            intLimit As Integer,
            scConnection As SqlConnection,
            stTransaction As SqlTransaction) As SqlCommand

        Dim strCommand As String

        ' Any negative limit leaves out TOP; zero gives TOP (0), which returns no rows.
        If intLimit < 0 Then
            strCommand = "SELECT "
        Else
            ' For example, a limit of 5 gives "SELECT TOP (5) [PosButtonID], [PosButtonX],
            ' [PosButtonY], [PosButtonAction]".
            strCommand = "SELECT TOP (" & intLimit & ") "
        End If

        ' The column list always comes from EscapedSelectFields, which keeps the order the reader
        ' constructor relies on.
        strCommand &= String.Join(", ", EscapedSelectFields) & vbCrLf &
                "FROM [PosButtons]"

        If (astrWhere IsNot Nothing) AndAlso (astrWhere.Length > 0) Then
            ' Same bracketed AND joining as in CreateCount.
            strCommand &= vbCrLf & "WHERE (" & String.Join(")" & vbCrLf & "AND (", astrWhere) & ")"
        End If

        If (astrSort IsNot Nothing) AndAlso (astrSort.Length > 0) Then
            ' Sort terms are joined with commas in the order given.
            strCommand &= vbCrLf & "ORDER BY " & String.Join(", ", astrSort)
        End If

        Dim scCommand As New SqlCommand(strCommand, scConnection, stTransaction)

        scCommand.CommandTimeout = SQLTIMEOUT

        If (aspParams IsNot Nothing) AndAlso (aspParams.Length > 0) Then
            scCommand.Parameters.AddRange(aspParams)
        End If

        Return scCommand
    End Function

    ''' <summary>
    ''' Parameters are added without values; SetParamsInsert fills them by index before each run.
    ''' </summary>
    Protected Shared Function CreateInsert(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strCommand As String =
                "INSERT INTO [PosButtons] ([PosButtonID], [PosButtonX], [PosButtonY], [PosButtonAction])" & vbCrLf &
                "VALUES (@PosButtonID, @PosButtonX, @PosButtonY, @PosButtonAction)"

        Dim scCommand As New SqlCommand(strCommand, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}

        scCommand.Parameters.Add("@PosButtonID", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@PosButtonX", SqlDbType.Int)
        scCommand.Parameters.Add("@PosButtonY", SqlDbType.Int)
        ' The action is sent as VarChar, matching the VARCHAR(MAX) column type used for #Source.
        scCommand.Parameters.Add("@PosButtonAction", SqlDbType.VarChar)

        Return scCommand
    End Function

    ''' <summary>
    ''' Updates X, Y and the action for the row with the given ID; the ID itself is never changed by
    ''' this statement.
    ''' </summary>
    Protected Shared Function CreateUpdate(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strCommand As String =
                "UPDATE [PosButtons]" & vbCrLf &
                "SET [PosButtonX] = @PosButtonX, [PosButtonY] = @PosButtonY, [PosButtonAction] = @PosButtonAction" & vbCrLf &
                "WHERE ([PosButtonID] = @PosButtonID)"

        Dim scCommand As New SqlCommand(strCommand, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}

        scCommand.Parameters.Add("@PosButtonID", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@PosButtonX", SqlDbType.Int)
        scCommand.Parameters.Add("@PosButtonY", SqlDbType.Int)
        scCommand.Parameters.Add("@PosButtonAction", SqlDbType.VarChar)

        Return scCommand
    End Function

    ''' <summary>
    ''' Removes at most the single row with this ID.
    ''' </summary>
    Protected Shared Function CreateDelete(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strCommand As String =
                "DELETE FROM [PosButtons]" & vbCrLf &
                "WHERE [PosButtonID] = @PosButtonID"

        Dim scCommand As New SqlCommand(strCommand, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}

        scCommand.Parameters.Add("@PosButtonID", SqlDbType.UniqueIdentifier)

        Return scCommand
    End Function

    ''' <summary>
    ''' Assembles the MERGE from the flags: insert for IDs not found in the table, delete for table
    ''' rows not found in #Source, update for matched rows flagged as modified, and an output row
    ''' for each action taken.
    ''' </summary>
    Protected Shared Function CreateBulkMerge(blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, astrPartitionFields() As String, scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        ' The ON clause also pairs a NULL ID with a NULL ID, so a row with no ID in #Source
        ' matches a table row with no ID rather than being inserted.
        Dim strCommand As String =
                "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbCrLf &
                "MERGE INTO [PosButtons] AS d" & vbCrLf &
                "USING [#Source] AS s" & vbCrLf &
                "ON (((d.[PosButtonID] IS NOT NULL AND s.[PosButtonID] IS NOT NULL AND d.[PosButtonID] = s.[PosButtonID]) OR (d.[PosButtonID] IS NULL AND s.[PosButtonID] IS NULL)))" & vbCrLf

        ' Partition fields narrow the match to rows that also agree on those columns; their names
        ' are escaped with EscapeSqlName.
        If (astrPartitionFields IsNot Nothing) AndAlso (astrPartitionFields.Length > 0) Then
            strCommand &= "AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField) "d." & EscapeSqlName(strField) & " = s." & EscapeSqlName(strField)).ToArray) & ")" & vbCrLf
        End If

        ' Inserts ignore the modified flag, so every unmatched source row is inserted.
        If blnInsert Then
            strCommand &=
                "WHEN NOT MATCHED BY TARGET" & vbCrLf &
                "    THEN INSERT ([PosButtonID], [PosButtonX], [PosButtonY], [PosButtonAction])" & vbCrLf &
                "    VALUES (s.[PosButtonID], s.[PosButtonX], s.[PosButtonY], s.[PosButtonAction])" & vbCrLf
        End If

        ' Delete is enabled only by Sync among the callers shown.
        If blnDelete Then
            If (astrPartitionFields IsNot Nothing) AndAlso (astrPartitionFields.Length > 0) Then
                ' With partition fields the delete is limited to rows whose field equals a
                ' parameter named @ plus the field name, which would have to be on the command;
                ' every call here passes Nothing, so the unrestricted form below is used.
                strCommand &= "WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField) "d." & EscapeSqlName(strField) & " = @" & strField).ToArray) & ")" & vbCrLf
            Else
                strCommand &= "WHEN NOT MATCHED BY SOURCE" & vbCrLf
            End If

            strCommand &=
                "    THEN DELETE" & vbCrLf
        End If

        ' Matched rows whose flag is 0 are left alone and produce no output row.
        If blnUpdate Then
            strCommand &=
                "WHEN MATCHED AND " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & vbCrLf &
                "    THEN UPDATE SET d.[PosButtonX] = s.[PosButtonX], d.[PosButtonY] = s.[PosButtonY], d.[PosButtonAction] = s.[PosButtonAction]" & vbCrLf
        End If

        ' Each row changed by the MERGE adds its action and source index to @Output, and the final
        ' SELECT returns them for ProcessMerge to count; for deleted rows the source index is NULL
        ' because they have no source row.
        strCommand &=
                "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbCrLf &
                "SELECT * FROM @Output"

        Return New SqlCommand(strCommand, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
    End Function

    ''' <summary>
    ''' Deletes every table row whose ID appears in #Source, using the same NULL-matching rule as
    ''' the MERGE.
    ''' </summary>
    Protected Shared Function CreateBulkDelete(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strCommand As String =
                "DELETE d" & vbCrLf &
                "FROM [PosButtons] d" & vbCrLf &
                "INNER JOIN [#Source] s ON (((d.[PosButtonID] IS NOT NULL AND s.[PosButtonID] IS NOT NULL AND d.[PosButtonID] = s.[PosButtonID]) OR (d.[PosButtonID] IS NULL AND s.[PosButtonID] IS NULL)))"

        Return New SqlCommand(strCommand, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
    End Function

    ''' <summary>
    ''' Wraps a name in brackets and doubles any closing bracket, so "a]b" becomes "[a]]b]".
    ''' </summary>
    Protected Shared Function EscapeSqlName(strName As String) As String
        Return "[" & strName.Replace("]", "]]") & "]"
    End Function

#End Region

#Region " Async Methods "

#Region " GetCount Method "

    ''' <summary>
    ''' Same as GetCount, awaiting the scalar.
    ''' </summary>
    Public Shared Async Function GetCountAsync(
            scConnection As SqlConnection,
            Optional stTransaction As SqlTransaction = Nothing) As Task(Of Integer)

        Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return CType(Await LoadFromScalarAsync(scCommand), Integer)
        End Using
    End Function

#End Region

#Region " LoadAll Method "

    ''' <summary>
    ''' Same as LoadAll, reading rows with ReadAsync.
    ''' </summary>
    Public Shared Async Function LoadAllAsync(
            scConnection As SqlConnection,
            Optional stTransaction As SqlTransaction = Nothing) As Task(Of List(Of DbPcsPosButtons))

        Using scCommand As SqlCommand = CreateSelect(
                Nothing, Nothing, Nothing,
                scConnection, stTransaction)

            Return Await LoadFromCommandListAsync(scCommand)
        End Using
    End Function


#End Region

#Region " LoadByID Method "

    ''' <summary>
    ''' Same as LoadByID; the task result is Nothing when no row has that ID.
    ''' </summary>
    Public Shared Async Function LoadByIDAsync(gPosButtonID As Guid, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of DbPcsPosButtons)

        Using scCommand As SqlCommand = CreateSelect(
                New String() {"[PosButtonID] = @PosButtonID"},
                New SqlParameter() {
                CreateParam("@PosButtonID", SqlDbType.UniqueIdentifier, gPosButtonID)
            },
                Nothing,
                scConnection, stTransaction)

            Return Await LoadFromCommandAsync(scCommand)
        End Using
    End Function


#End Region

#Region " Save Method "

    ''' <summary>
    ''' Same decision as Save; flags are cleared only after the awaited command completes without
    ''' error.
    ''' </summary>
    Public Async Function SaveAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task

        If m_blnIsNew Then
            Using scInsert As SqlCommand = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scInsert)
                Await scInsert.ExecuteNonQueryAsync()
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

#End Region

#Region " Delete Method "

    ''' <summary>
    ''' Same as Delete: records never saved are skipped and the flags are left unchanged.
    ''' </summary>
    Public Async Function DeleteAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task

        If Not m_blnIsNew Then
            Using scDelete As SqlCommand = CreateDelete(scConnection, stTransaction)
                SetParamsDelete(scDelete)
                Await scDelete.ExecuteNonQueryAsync()
            End Using
        End If
    End Function

#End Region

#Region " Save Collection Method "

    ''' <summary>
    ''' Same filtering as the synchronous Save collection method, with no delete in the merge.
    ''' </summary>
    Public Shared Async Function SaveAsync(lstRecords As List(Of DbPcsPosButtons),
            scConnection As SqlConnection,
            Optional stTransaction As SqlTransaction = Nothing) As Task(Of Changes)

        Dim llChanges As New LinkedList(Of DbPcsPosButtons)

        For Each rrRecord As DbPcsPosButtons In lstRecords
            If rrRecord.m_blnIsNew OrElse rrRecord.m_blnIsDirty Then
                llChanges.AddLast(rrRecord)
            End If
        Next

        Return Await BulkMergeAsync(llChanges.ToArray, True, True, False, scConnection, stTransaction)
    End Function

#End Region

#Region " Sync Collection Method "

    ''' <summary>
    ''' Same as Sync: table rows whose IDs are absent from the list are deleted.
    ''' </summary>
    Public Shared Async Function SyncAsync(lstRecords As List(Of DbPcsPosButtons),
            scConnection As SqlConnection,
            Optional stTransaction As SqlTransaction = Nothing) As Task(Of Changes)

        Return Await BulkMergeAsync(lstRecords.ToArray, True, True, True, scConnection, stTransaction)
    End Function

#End Region

#Region " Delete Collection Method "

    ''' <summary>
    ''' Same as the synchronous collection Delete, returning the number of rows removed.
    ''' </summary>
    Public Shared Async Function DeleteAsync(lstRecords As List(Of DbPcsPosButtons),
            scConnection As SqlConnection,
            Optional stTransaction As SqlTransaction = Nothing) As Task(Of Integer)

        Return Await BulkDeleteAsync(lstRecords.ToArray, scConnection, stTransaction)
    End Function

#End Region

#Region " Bulk Helpers "

    ''' <summary>
    ''' Same order of steps as BulkMerge: create #Source, upload, merge, then drop or keep #Source
    ''' by the same rule.
    ''' </summary>
    Protected Shared Async Function BulkMergeAsync(atRecords() As DbPcsPosButtons, blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As Task(Of Changes)

        Dim result As Changes
        Dim exError As Exception = Nothing

        Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)

        Try
            Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)

            Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                result = Await ProcessMergeAsync(atRecords, scMerge, scConnection, stTransaction)
            End Using
        Catch ex As Exception
            exError = ex
        Finally
            ' The drop here runs synchronously, since Await is not allowed inside a Finally block
            ' in Visual Basic.
            If (exError Is Nothing) OrElse (stTransaction Is Nothing) Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try

        If exError IsNot Nothing Then
            Throw exError
        End If

        For Each rrRecord As DbPcsPosButtons In atRecords
            rrRecord.m_blnIsNew = False
            rrRecord.m_blnIsDirty = False
        Next

        Return result
    End Function

    ''' <summary>
    ''' Same order of steps as BulkDelete, using awaited create, copy and delete.
    ''' </summary>
    Protected Shared Async Function BulkDeleteAsync(atRecords() As DbPcsPosButtons, scConnection As SqlConnection, stTransaction As SqlTransaction) As Task(Of Integer)

        Dim exError As Exception = Nothing

        Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)

        Try
            Using dtSource As DataTable = CreateBulkDeleteTable()
                For Each rrRecord As DbPcsPosButtons In atRecords
                    Dim drRow As DataRow = dtSource.NewRow

                    rrRecord.SetRowDelete(drRow)
                    dtSource.Rows.Add(drRow)
                Next

                Using sbCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    sbCopy.DestinationTableName = "#Source"

                    For Each dcColumn As DataColumn In dtSource.Columns
                        sbCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                    Next

                    ' The upload must finish before the delete join runs, which the Await
                    ' guarantees.
                    Await sbCopy.WriteToServerAsync(dtSource)
                End Using
            End Using

            Using scMerge As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                Return Await scMerge.ExecuteNonQueryAsync()
            End Using
        Catch ex As Exception
            exError = ex
        Finally
            If (exError Is Nothing) OrElse (stTransaction Is Nothing) Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try

        If exError IsNot Nothing Then
            Throw exError
        End If
    End Function

    ''' <summary>
    ''' Same counting as ProcessMerge, reading the output rows with ReadAsync.
    ''' </summary>
    Protected Shared Async Function ProcessMergeAsync(atRecords() As DbPcsPosButtons, scMerge As SqlCommand, scConnection As SqlConnection, stTransaction As SqlTransaction) As Task(Of Changes)

        Dim intInsert As Integer, intUpdate As Integer, intDelete As Integer

        Using drMerge As SqlDataReader = Await scMerge.ExecuteReaderAsync()
            Try
                Do While Await drMerge.ReadAsync()
                    Select Case CStr(drMerge(0)).ToLowerInvariant
                        Case "insert"
                            intInsert += 1
                        Case "update"
                            intUpdate += 1
                        Case "delete"
                            intDelete += 1
                    End Select
                Loop
            Finally
                drMerge.Close()
            End Try
        End Using

        Return New Changes(intInsert, intUpdate, intDelete)
    End Function

    ''' <summary>
    ''' Same row building and name-mapped copy as UploadMergeRecordsToTemp; the copy is awaited.
    ''' </summary>
    Protected Shared Async Function UploadMergeRecordsToTempAsync(atRecords() As DbPcsPosButtons, scConnection As SqlConnection, stTransaction As SqlTransaction) As Task

        Using dtSource As DataTable = CreateBulkMergeTable()
            For Each rrRecord As DbPcsPosButtons In atRecords
                Dim drRow As DataRow = dtSource.NewRow

                rrRecord.SetRowMerge(drRow)
                dtSource.Rows.Add(drRow)
            Next

            Using sbCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                sbCopy.DestinationTableName = "#Source"

                For Each dcColumn As DataColumn In dtSource.Columns
                    sbCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                Next

                Await sbCopy.WriteToServerAsync(dtSource)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Must create the same columns as CreateMergeSourceTempTable, since the shared CreateBulkMerge
    ''' reads them.
    ''' </summary>
    Protected Shared Async Function CreateMergeSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
        Dim strCommand As String =
                "CREATE TABLE [#Source] ([PosButtonID] UNIQUEIDENTIFIER, [PosButtonX] INT, [PosButtonY] INT, [PosButtonAction] VARCHAR(MAX), [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"

        Using scCommand As New SqlCommand(strCommand, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Same single-column #Source as CreateDeleteSourceTempTable.
    ''' </summary>
    Protected Shared Async Function CreateDeleteSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
        Dim strCommand As String =
                "CREATE TABLE [#Source] ([PosButtonID] UNIQUEIDENTIFIER)"

        Using scCommand As New SqlCommand(strCommand, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Awaited form of DropSourceTempTable with the same statement.
    ''' </summary>
    Protected Shared Async Function DropSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
        Dim strCommand As String = "DROP TABLE [#Source]"

        Using scCommand As New SqlCommand(strCommand, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

#End Region

#Region " Load Helpers "

    ''' <summary>
    ''' Task result is the first column of the first row, or Nothing for an empty result.
    ''' </summary>
    Protected Shared Async Function LoadFromScalarAsync(scCommand As SqlCommand) As Task(Of Object)
        Return Await scCommand.ExecuteScalarAsync()
    End Function

    ''' <summary>
    ''' Same single-row rule as LoadFromCommand, using the fixed-position constructor.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandAsync(scCommand As SqlCommand) As Task(Of DbPcsPosButtons)
        Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync()
            Try
                If Await drReader.ReadAsync() Then
                    Return New DbPcsPosButtons(drReader)
                End If
            Finally
                drReader.Close()
            End Try
        End Using

        Return Nothing
    End Function

    ''' <summary>
    ''' Same as LoadFromCommandList; rows keep the order the server returns them in.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandListAsync(scCommand As SqlCommand) As Task(Of List(Of DbPcsPosButtons))
        Dim lstRecords As New List(Of DbPcsPosButtons)

        Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync()
            Try
                Do While Await drReader.ReadAsync()
                    lstRecords.Add(New DbPcsPosButtons(drReader))
                Loop
            Finally
                drReader.Close()
            End Try
        End Using

        Return lstRecords
    End Function

#End Region

#End Region

End Class
