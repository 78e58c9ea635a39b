' Maps rows of the SQL Server table OperatorLoggedIn, keyed by OperatorCode together with
' Register, to objects that remember whether they are new or have been changed since loading.
' Single records are written with parameterised INSERT, UPDATE and DELETE commands, chosen from
' those two flags. Lists of records are bulk-copied into a session temp table named #Source and
' then applied with one MERGE or DELETE-join, so every bulk call must create, fill, use and drop
' that table in order on one connection. Separate shared helpers manage login presence: each
' purges rows not seen for a minute, inside its own transaction. Most operations also have Async
' twins that follow the same steps.
Imports System.ComponentModel

Public Class DbPcsOperatorLoggedIn
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Raised only from RaisePropertyChanged, and only when a setter really changes a value, so
    ''' loading from a reader never fires it.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' CommandTimeout is in seconds, so this allows 30 s.
    ''' </summary>
    Public Const SQLTIMEOUT As Integer = 30

    ''' <summary>
    ''' This column name must stay identical to the literal column in the CREATE TABLE text of both
    ''' merge temp-table builders, because bulk-copy mappings and the MERGE's WHEN MATCHED test both
    ''' look it up by name.
    ''' </summary>
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

    ''' <summary>
    ''' Bracket-quoted column names, in the same order as the SELECT list built by CreateSelect.
    ''' </summary>
    Public Shared ReadOnly EscapedSelectFields As String() = {
        "[OperatorCode]",
        "[Register]",
        "[LastSeenUTC]"
    }

    ''' <summary>
    ''' The three value fields hold the row's columns; the key used for UPDATE and DELETE is the
    ''' current OperatorCode plus Register.
    ''' </summary>
    Private m_shtOperatorCode As Short

    ''' <summary>
    ''' Tally of what one bulk merge did, counted from the MERGE OUTPUT rows.
    ''' </summary>
    Public Structure Changes
        Public Total As Integer
        Public Inserted As Integer
        Public Updated As Integer
        Public Deleted As Integer

        ''' <summary>
        ''' Total is the sum of the three counts, so Changes(2, 1, 0) gives Total 3.
        ''' </summary>
        Public Sub New(ByVal intInserted As Integer, ByVal intUpdated As Integer, ByVal intDeleted As Integer)
            Total = CType(intInserted + intUpdated + intDeleted, Integer)
            Inserted = intInserted
            Updated = intUpdated
            Deleted = intDeleted
        End Sub

    End Structure

    Private m_strRegister As String
    Private m_dLastSeenUTC As Date
    ''' <summary>
    ''' True only for objects made with the parameterless constructor, until a successful save or
    ''' bulk merge; it makes Save insert instead of update and makes Delete do nothing.
    ''' </summary>
    Private m_blnIsNew As Boolean
    ''' <summary>
    ''' Set by any setter that changes a value; cleared after a save. It is also uploaded as the
    ''' __MODIFIED__ flag, so a bulk merge updates only matched rows whose object was changed.
    ''' </summary>
    Private m_blnIsDirty As Boolean

    Public Property OperatorCode As Short
        Get
            Return m_shtOperatorCode
        End Get
        Set
            ' Shared Object.Equals compares boxed values, so writing the same number, an equal
            ' string or the same Date leaves the dirty flag and the event untouched.
            If (Not Equals(m_shtOperatorCode, Value)) Then
                m_shtOperatorCode = Value
                m_blnIsDirty = True

                RaisePropertyChanged("OperatorCode")
            End If
        End Set
    End Property

    Public Property Register As String
        Get
            Return m_strRegister
        End Get
        Set
            If (Not Equals(m_strRegister, Value)) Then
                m_strRegister = Value
                m_blnIsDirty = True

                RaisePropertyChanged("Register")
            End If
        End Set
    End Property

    Public Property LastSeenUTC As Date
        Get
            Return m_dLastSeenUTC
        End Get
        Set
            If (Not Equals(m_dLastSeenUTC, Value)) Then
                m_dLastSeenUTC = Value
                m_blnIsDirty = True

                RaisePropertyChanged("LastSeenUTC")
            End If
        End Set
    End Property

    ''' <summary>
    ''' A record built here counts as new, so its first Save issues an INSERT even when no property
    ''' was set.
    ''' </summary>
    Public Sub New()
        m_blnIsNew = True
    End Sub

    ''' <summary>
    ''' Reads by position 0, 1, 2, which matches the column order of the SELECT in CreateSelect; any
    ''' other command fed to LoadFromCommand or LoadFromCommandList must return the columns in that
    ''' order. The flags stay False, so the record counts as existing and clean.
    ''' </summary>
    Protected Sub New(ByVal drReader As SqlClient.SqlDataReader)
        m_shtOperatorCode = CShort(drReader(0))
        m_strRegister = CStr(drReader(1))
        m_dLastSeenUTC = CDate(drReader(2))

    End Sub

    ''' <summary>
    ''' Reads only the columns the Ordinals object found; a column reported as -1 leaves its field
    ''' at the type default (0, Nothing or Date.MinValue). Like the other reader constructor, it
    ''' marks the record as existing and clean.
    ''' </summary>
    Public Sub New(ByVal drReader As SqlClient.SqlDataReader, ByVal oOrdinals As Ordinals)
        If (oOrdinals.FieldOperatorCode > -1) Then
            m_shtOperatorCode = CShort(drReader(oOrdinals.FieldOperatorCode))
        End If

        If (oOrdinals.FieldRegister > -1) Then
            m_strRegister = CStr(drReader(oOrdinals.FieldRegister))
        End If

        If (oOrdinals.FieldLastSeenUTC > -1) Then
            m_dLastSeenUTC = CDate(drReader(oOrdinals.FieldLastSeenUTC))
        End If

    End Sub

    Protected Sub RaisePropertyChanged(ByVal strPropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))
    End Sub

    ''' <summary>
    ''' Fills parameters by position, so the order must match the Parameters.Add calls in
    ''' CreateInsert: OperatorCode, Register, LastSeenUTC.
    ''' </summary>
    Protected Sub SetParamsInsert(ByVal scCommand As SqlClient.SqlCommand)
        scCommand.Parameters(0).Value = m_shtOperatorCode
        scCommand.Parameters(1).Value = m_strRegister
        scCommand.Parameters(2).Value = m_dLastSeenUTC

    End Sub

    ''' <summary>
    ''' The position order matches CreateUpdate, where the two key parameters serve both SET and
    ''' WHERE.
    ''' </summary>
    Protected Sub SetParamsUpdate(ByVal scCommand As SqlClient.SqlCommand)
        scCommand.Parameters(0).Value = m_shtOperatorCode
        scCommand.Parameters(1).Value = m_strRegister
        scCommand.Parameters(2).Value = m_dLastSeenUTC

    End Sub

    ''' <summary>
    ''' Only the two key columns are needed, matching the two parameters of CreateDelete.
    ''' </summary>
    Protected Sub SetParamsDelete(ByVal scCommand As SqlClient.SqlCommand)
        scCommand.Parameters(0).Value = m_shtOperatorCode
        scCommand.Parameters(1).Value = m_strRegister
    End Sub

    ''' <summary>
    ''' Column positions follow CreateBulkMergeTable: the three values, then the modified flag.
    ''' </summary>
    Protected Sub SetRowMerge(ByVal drRow As DataRow)
        drRow(0) = m_shtOperatorCode
        drRow(1) = m_strRegister
        drRow(2) = m_dLastSeenUTC

        ' The dirty flag, not the new flag, decides the __MODIFIED__ column. A new record still
        ' gets inserted through WHEN NOT MATCHED BY TARGET. If its key already exists and it is
        ' not dirty, the merge leaves the row alone.
        drRow(3) = m_blnIsDirty
    End Sub

    ''' <summary>
    ''' Fills the two key columns of a row from CreateBulkDeleteTable.
    ''' </summary>
    Protected Sub SetRowDelete(ByVal drRow As DataRow)
        drRow(0) = m_shtOperatorCode
        drRow(1) = m_strRegister
    End Sub

    ''' <summary>
    ''' Counts every row in the table, because no WHERE parts are passed; ExecuteScalar returns the
    ''' COUNT(*) value, which is then converted to Integer.
    ''' </summary>
    Public Shared Function GetCount(ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Integer
        Using scCommand As SqlClient.SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return CType(LoadFromScalar(scCommand), Integer)
        End Using
    End Function

    ''' <summary>
    ''' Loads every row with no ORDER BY, so the list order is whatever the server returns.
    ''' </summary>
    Public Shared Function LoadAll(ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As List(Of DbPcsOperatorLoggedIn)
        Using scCommand As SqlClient.SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Chooses INSERT for new records and UPDATE for changed existing ones; a clean existing record
    ''' causes no database call.
    ''' </summary>
    Public Sub Save(ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing)
        ' Both flags are cleared only after ExecuteNonQuery returns, so a failed command leaves
        ' the record ready to be saved again.
        If (m_blnIsNew = True) Then
            Using scCommand As SqlClient.SqlCommand = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scCommand)
                scCommand.ExecuteNonQuery()

                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        ElseIf (m_blnIsDirty = True) Then
            ' The UPDATE's WHERE uses the record's current OperatorCode and Register. After a key
            ' property is changed, the row it touches is therefore the one whose key equals the
            ' new values.
            Using scCommand As SqlClient.SqlCommand = CreateUpdate(scConnection, stTransaction)
                SetParamsUpdate(scCommand)
                scCommand.ExecuteNonQuery()

                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Removes the row whose key equals the current OperatorCode and Register; new records are
    ''' skipped because they were never written. The flags are not changed.
    ''' </summary>
    Public Sub Delete(ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing)
        If (m_blnIsNew = False) Then
            Using scCommand As SqlClient.SqlCommand = CreateDelete(scConnection, stTransaction)
                SetParamsDelete(scCommand)
                scCommand.ExecuteNonQuery()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Sends only new or dirty records to a merge that inserts and updates but never deletes. For
    ''' example, with 5 records of which 2 are new and 1 is dirty, 3 rows are uploaded.
    ''' </summary>
    Public Shared Function Save(ByVal lstRecords As List(Of DbPcsOperatorLoggedIn), ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Changes
        Dim llstUpdated As LinkedList(Of DbPcsOperatorLoggedIn) = New LinkedList(Of DbPcsOperatorLoggedIn)

        For Each Record As DbPcsOperatorLoggedIn In lstRecords
            If (Record.m_blnIsNew = True OrElse Record.m_blnIsDirty = True) Then
                llstUpdated.AddLast(Record)
            End If
        Next

        ' With an empty filtered list the merge still runs, against an empty #Source, and returns
        ' zero counts.
        Return BulkMerge(llstUpdated.ToArray(), True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Makes the table match the list: missing keys are inserted, dirty matches are updated, and
    ''' because no partition fields are passed, every table row whose key is absent from the list is
    ''' deleted. An empty list therefore deletes every row.
    ''' </summary>
    Public Shared Function Sync(ByVal lstRecords As List(Of DbPcsOperatorLoggedIn), ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Changes
        Return BulkMerge(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Deletes table rows whose key matches any record, and returns the server's affected-row
    ''' count; the records' flags are not changed.
    ''' </summary>
    Public Shared Function Delete(ByVal lstRecords As List(Of DbPcsOperatorLoggedIn), ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Integer
        Return BulkDelete(lstRecords.ToArray(), scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Runs the merge in a fixed order: create #Source, bulk-copy the records into it, run the
    ''' MERGE and count its OUTPUT, then drop #Source. On success every passed record is marked as
    ''' existing and clean.
    ''' </summary>
    Protected Shared Function BulkMerge(ByVal atRecords As DbPcsOperatorLoggedIn(), ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As Changes
        Dim oResult As Changes
        Dim exError As Exception = Nothing

        ' This call sits outside the Try, so if creating #Source fails there is nothing to drop,
        ' and the exception propagates directly.
        CreateMergeSourceTempTable(scConnection, stTransaction)

        Try
            UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)

            Using scCommand As SqlClient.SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                oResult = ProcessMerge(atRecords, scCommand, scConnection, stTransaction)
            End Using
        Catch ex As Exception
            exError = ex
        Finally
            ' The drop runs after success, or after failure when no caller transaction was passed.
            ' After a failure inside a caller's transaction no further command is sent on it, and
            ' #Source stays on the connection until it is dropped or rolled back.
            If (exError Is Nothing OrElse stTransaction Is Nothing) Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try

        ' The error is rethrown only after the cleanup decision, so the flags below are never
        ' cleared for a failed merge.
        If (exError IsNot Nothing) Then
            Throw exError
        End If

        ' Every uploaded record is marked clean, including new ones whose key already existed and
        ' were left untouched by the merge.
        For Each Record As DbPcsOperatorLoggedIn In atRecords
            Record.m_blnIsNew = False
            Record.m_blnIsDirty = False
        Next

        Return oResult
    End Function

    ''' <summary>
    ''' Follows the same sequence as BulkMerge, using the two-column delete temp table and a DELETE
    ''' joined to it instead of a MERGE.
    ''' </summary>
    Protected Shared Function BulkDelete(ByVal atRecords As DbPcsOperatorLoggedIn(), ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As Integer
        Dim intDeleted As Integer
        Dim exError As Exception = Nothing

        CreateDeleteSourceTempTable(scConnection, stTransaction)

        Try
            ' The DataTable is built in memory and shipped in one SqlBulkCopy call rather than one
            ' DELETE per record.
            Using dtSource As DataTable = CreateBulkDeleteTable()
                Dim drSourceRow As DataRow

                For Each Record As DbPcsOperatorLoggedIn In atRecords
                    drSourceRow = dtSource.NewRow()
                    Record.SetRowDelete(drSourceRow)
                    dtSource.Rows.Add(drSourceRow)
                Next

                ' Passing the caller's transaction (or Nothing) makes the copy run in the same
                ' transaction as the temp-table creation and the delete.
                Using sbcBulkCopy As New SqlClient.SqlBulkCopy(scConnection, SqlClient.SqlBulkCopyOptions.Default, stTransaction)
                    sbcBulkCopy.DestinationTableName = "#Source"

                    For Each dcColumn As DataColumn In dtSource.Columns
                        ' Mapping by name, rather than position, keeps the copy independent of
                        ' column order in #Source.
                        sbcBulkCopy.ColumnMappings.Add(New SqlClient.SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                    Next

                    sbcBulkCopy.WriteToServer(dtSource)
                End Using
            End Using

            Using scCommand As SqlClient.SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                ' Duplicate keys in the list add duplicate #Source rows, but the join deletes each
                ' table row once, so the count is of table rows removed.
                intDeleted = scCommand.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            exError = ex
        Finally
            If (exError Is Nothing OrElse stTransaction Is Nothing) Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try

        If (exError IsNot Nothing) Then
            Throw exError
        End If

        Return intDeleted
    End Function

    Protected Shared Function ProcessMerge(ByVal atRecords As DbPcsOperatorLoggedIn(), ByVal scMerge As SqlClient.SqlCommand, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As Changes
        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer

        Using drReader As SqlClient.SqlDataReader = scMerge.ExecuteReader()
            Try
                While drReader.Read()
                    ' Any other action text is ignored and not counted.
                    Select Case CStr(drReader(0)).ToLowerInvariant()
                        Case "insert" : intInserted = intInserted + 1
                        Case "update" : intUpdated = intUpdated + 1
                        Case "delete" : intDeleted = intDeleted + 1
                    End Select
                End While
            Finally
                drReader.Close()
            End Try
        End Using

        Return New Changes(intInserted, intUpdated, intDeleted)
    End Function

    ''' <summary>
    ''' Builds one DataRow per record in array order and bulk-copies them into #Source; the identity
    ''' column __RecordIndex__ is not mapped, so the server numbers the rows from 0.
    ''' </summary>
    Protected Shared Sub UploadMergeRecordsToTemp(ByVal atRecords As DbPcsOperatorLoggedIn(), ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction)
        Dim drSourceRow As DataRow

        Using dtSource As DataTable = CreateBulkMergeTable()

            For Each Record As DbPcsOperatorLoggedIn In atRecords
                drSourceRow = dtSource.NewRow()
                ' Every row gets an explicit __MODIFIED__ value, which the NOT NULL BIT column
                ' requires.
                Record.SetRowMerge(drSourceRow)
                dtSource.Rows.Add(drSourceRow)
            Next

            Using sbcBulkCopy As New SqlClient.SqlBulkCopy(scConnection, SqlClient.SqlBulkCopyOptions.Default, stTransaction)
                ' The name must match the temp table created in the same session; a # table is
                ' visible only on the connection that created it.
                sbcBulkCopy.DestinationTableName = "#Source"

                For Each dcColumn As DataColumn In dtSource.Columns
                    sbcBulkCopy.ColumnMappings.Add(New SqlClient.SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                Next

                sbcBulkCopy.WriteToServer(dtSource)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Creates the merge staging table on the caller's connection. It fails if #Source already
    ''' exists there, for example after a failed merge inside a transaction that was not rolled
    ''' back.
    ''' </summary>
    Protected Shared Sub CreateMergeSourceTempTable(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction)
        ' __RecordIndex__ starts at 0 and steps by 1 in insertion order, and the MERGE OUTPUT
        ' copies it from the source row.
        Dim strSQL As String = "CREATE TABLE [#Source] ([OperatorCode] SMALLINT, [Register] NVARCHAR(MAX), [LastSeenUTC] DATETIME2(7), [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"

        Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Only the key columns are needed to find the rows to delete.
    ''' </summary>
    Protected Shared Sub CreateDeleteSourceTempTable(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction)
        Dim strSQL As String = "CREATE TABLE [#Source] ([OperatorCode] SMALLINT, [Register] NVARCHAR(MAX))"

        Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Shared by both bulk paths, since both stage into the same temp-table name.
    ''' </summary>
    Protected Shared Sub DropSourceTempTable(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction)
        Dim strSQL As String = "DROP TABLE [#Source]"

        Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Column order and names must agree with SetRowMerge's positions and with the #Source column
    ''' names, because the bulk copy maps by name.
    ''' </summary>
    Protected Shared Function CreateBulkMergeTable() As DataTable
        Dim dtTable As New DataTable("OperatorLoggedIn")

        dtTable.Columns.Add("OperatorCode", GetType(Short))
        dtTable.Columns.Add("Register", GetType(String))
        dtTable.Columns.Add("LastSeenUTC", GetType(Date))
        ' Uses the same constant that the MERGE's WHEN MATCHED condition checks.
        dtTable.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))

        Return dtTable
    End Function

    ''' <summary>
    ''' Two key columns, matching SetRowDelete and CreateDeleteSourceTempTable.
    ''' </summary>
    Protected Shared Function CreateBulkDeleteTable() As DataTable
        Dim dtTable As New DataTable("OperatorLoggedIn")

        dtTable.Columns.Add("OperatorCode", GetType(Short))
        dtTable.Columns.Add("Register", GetType(String))

        Return dtTable
    End Function

    ''' <summary>
    ''' Returns the first column of the first row, or Nothing when the command returns no rows.
    ''' </summary>
    Protected Shared Function LoadFromScalar(ByVal scCommand As SqlClient.SqlCommand) As Object
        Return scCommand.ExecuteScalar()
    End Function

    ''' <summary>
    ''' Returns Nothing when the command yields no row; when it yields several, only the first is
    ''' turned into a record.
    ''' </summary>
    Protected Shared Function LoadFromCommand(ByVal scCommand As SqlClient.SqlCommand) As DbPcsOperatorLoggedIn
        Dim oResult As DbPcsOperatorLoggedIn = Nothing

        Using drReader As SqlClient.SqlDataReader = scCommand.ExecuteReader()
            Try
                If (drReader.Read() = True) Then
                    oResult = New DbPcsOperatorLoggedIn(drReader)
                End If
            Finally
                drReader.Close()
            End Try
        End Using

        Return oResult
    End Function

    ''' <summary>
    ''' Returns an empty list, never Nothing, when no rows match.
    ''' </summary>
    Protected Shared Function LoadFromCommandList(ByVal scCommand As SqlClient.SqlCommand) As List(Of DbPcsOperatorLoggedIn)
        Dim lstResults As List(Of DbPcsOperatorLoggedIn) = New List(Of DbPcsOperatorLoggedIn)

        Using drReader As SqlClient.SqlDataReader = scCommand.ExecuteReader()
            Try
                While drReader.Read() = True
                    lstResults.Add(New DbPcsOperatorLoggedIn(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using

        Return lstResults
    End Function

    ''' <summary>
    ''' Creates a typed parameter with its value, for callers building WHERE fragments for
    ''' CreateCount or CreateSelect.
    ''' </summary>
    Protected Shared Function CreateParam(ByVal strName As String, ByVal sdtType As SqlDbType, ByVal objValue As Object) As SqlClient.SqlParameter
        Return New SqlClient.SqlParameter(strName, sdtType) With {.Value = objValue}
    End Function

    Protected Shared Function CreateCount(ByVal astrWhere As String(), ByVal aspParams As SqlClient.SqlParameter(), ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        Dim strSQL As String = "SELECT COUNT(*)" & vbNewLine &
            "FROM [OperatorLoggedIn]"

        ' A null or empty fragment array leaves the count unfiltered.
        If (Not (astrWhere Is Nothing OrElse astrWhere.Length = 0)) Then
            strSQL = strSQL & vbNewLine & "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")"
        End If

        Dim scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
        scCommand.CommandTimeout = SQLTIMEOUT

        If (Not (aspParams Is Nothing OrElse aspParams.Length = 0)) Then
            scCommand.Parameters.AddRange(aspParams)
        End If

        Return scCommand
    End Function

    Protected Shared Function CreateSelect(ByVal astrWhere As String(), ByVal aspParams As SqlClient.SqlParameter(), ByVal astrSort As String(), ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' A negative limit omits TOP; any other value, 0 included, adds TOP (n), so a limit of 0
    ''' returns no rows.
    ''' </summary>
    Protected Shared Function CreateSelect(ByVal astrWhere As String(), ByVal aspParams As SqlClient.SqlParameter(), ByVal astrSort As String(), ByVal intLimit As Integer, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        Dim strSQL As String

        If (intLimit < 0) Then
            strSQL = "SELECT "
        Else
            strSQL = "SELECT TOP (" & intLimit & ") "
        End If

        strSQL = strSQL & "[OperatorCode], [Register], [LastSeenUTC]" & vbNewLine &
            "FROM [OperatorLoggedIn]"

        ' WHERE fragments are joined with AND exactly as in CreateCount.
        If (Not (astrWhere Is Nothing OrElse astrWhere.Length = 0)) Then
            strSQL = strSQL & vbNewLine & "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")"
        End If

        ' Sort entries are joined by commas as written, for example {"[LastSeenUTC] DESC"}.
        If (Not (astrSort Is Nothing OrElse astrSort.Length = 0)) Then
            strSQL = strSQL & vbNewLine & "ORDER BY " & String.Join(", ", astrSort)
        End If

        Dim scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
        scCommand.CommandTimeout = SQLTIMEOUT

        If (Not (aspParams Is Nothing OrElse aspParams.Length = 0)) Then
            scCommand.Parameters.AddRange(aspParams)
        End If

        Return scCommand
    End Function

    ''' <summary>
    ''' The parameters are created without values; SetParamsInsert fills them by position before
    ''' execution.
    ''' </summary>
    Protected Shared Function CreateInsert(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        Dim strSQL As String = "INSERT INTO [OperatorLoggedIn] ([OperatorCode], [Register], [LastSeenUTC])" & vbNewLine &
            "VALUES (@OperatorCode, @Register, @LastSeenUTC)"

        Dim scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@OperatorCode", SqlDbType.SmallInt)
        scCommand.Parameters.Add("@Register", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@LastSeenUTC", SqlDbType.DateTime2)

        Return scCommand
    End Function

    Protected Shared Function CreateUpdate(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        ' The key columns are set to the same parameters they are matched on, so this statement
        ' never changes a row's key.
        Dim strSQL As String = "UPDATE [OperatorLoggedIn]" & vbNewLine &
            "SET [OperatorCode] = @OperatorCode, [Register] = @Register, [LastSeenUTC] = @LastSeenUTC" & vbNewLine &
            "WHERE ([OperatorCode] = @OperatorCode) AND ([Register] = @Register)"

        Dim scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@OperatorCode", SqlDbType.SmallInt)
        scCommand.Parameters.Add("@Register", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@LastSeenUTC", SqlDbType.DateTime2)

        Return scCommand
    End Function

    ''' <summary>
    ''' Only the key parameters are declared; SetParamsDelete fills them by position.
    ''' </summary>
    Protected Shared Function CreateDelete(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        Dim strSQL As String = "DELETE FROM [OperatorLoggedIn]" & vbNewLine &
            "WHERE ([OperatorCode] = @OperatorCode) AND ([Register] = @Register)"

        Dim scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCommand.Parameters.Add("@OperatorCode", SqlDbType.SmallInt)
        scCommand.Parameters.Add("@Register", SqlDbType.NVarChar)

        Return scCommand
    End Function

    ''' <summary>
    ''' Builds one batch that merges #Source into the table and returns one output row per action.
    ''' The insert, delete and update branches are included according to the three flags, and the
    ''' two merge paths in this class pass Nothing for the partition fields.
    ''' </summary>
    Protected Shared Function CreateBulkMerge(ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal astrPartitionFields As String(), ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        Dim strSQL As String = "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbNewLine &
            "MERGE INTO [OperatorLoggedIn] AS d" & vbNewLine &
            "USING [#Source] AS s" & vbNewLine &
            "ON (d.[OperatorCode] = s.[OperatorCode] AND d.[Register] = s.[Register])" & vbNewLine

        ' Each partition field adds an extra equality between target and source, with the name
        ' bracket-escaped.
        If (Not (astrPartitionFields Is Nothing OrElse astrPartitionFields.Length = 0)) Then
            strSQL = strSQL & "AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField As String) "d." & EscapeSqlName(strField) & " = s." & EscapeSqlName(strField)).ToArray()) & ")" & vbNewLine
        End If

        ' New keys are inserted whatever their __MODIFIED__ value.
        If (blnInsert = True) Then
            strSQL = strSQL & "WHEN NOT MATCHED BY TARGET" & vbNewLine &
                "    THEN INSERT ([OperatorCode], [Register], [LastSeenUTC])" & vbNewLine &
                "    VALUES (s.[OperatorCode], s.[Register], s.[LastSeenUTC])" & vbNewLine
        End If

        ' With partition fields, deletion is limited to target rows whose field equals a parameter
        ' named @ plus the field name. That parameter must be supplied by the caller, because the
        ' returned command carries no parameters.
        If (blnDelete = True) Then
            If (Not (astrPartitionFields Is Nothing OrElse astrPartitionFields.Length = 0)) Then
                strSQL = strSQL & "WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField As String) "d." & EscapeSqlName(strField) & " = @" & strField).ToArray()) & ")" & vbNewLine
            Else
                strSQL = strSQL & "WHEN NOT MATCHED BY SOURCE" & vbNewLine
            End If

            strSQL = strSQL & "    THEN DELETE" & vbNewLine
        End If

        ' Matched rows are updated only when the uploaded flag is 1, so clean records cost no
        ' writes.
        If (blnUpdate = True) Then
            strSQL = strSQL & "WHEN MATCHED AND " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & vbNewLine &
                "    THEN UPDATE SET d.[OperatorCode] = s.[OperatorCode], d.[Register] = s.[Register], d.[LastSeenUTC] = s.[LastSeenUTC]" & vbNewLine
        End If

        ' OUTPUT is collected into a table variable and then selected, so the caller reads the
        ' actions as an ordinary result set.
        strSQL = strSQL & "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbNewLine &
            "SELECT * FROM @Output"

        Return New SqlClient.SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
    End Function

    ''' <summary>
    ''' Deletes by joining on both key columns, so only exact OperatorCode and Register pairs are
    ''' removed.
    ''' </summary>
    Protected Shared Function CreateBulkDelete(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        Dim strSQL As String = "DELETE d" & vbNewLine &
            "FROM [OperatorLoggedIn] d" & vbNewLine &
            "INNER JOIN [#Source] s ON (d.[OperatorCode] = s.[OperatorCode] AND d.[Register] = s.[Register])"

        Return New SqlClient.SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
    End Function

    ''' <summary>
    ''' Locates this class's columns by name in any reader, for queries whose column order differs
    ''' from CreateSelect.
    ''' </summary>
    Public NotInheritable Class Ordinals

        Public FieldOperatorCode As Integer
        Public FieldRegister As Integer
        Public FieldLastSeenUTC As Integer

        ''' <summary>
        ''' Names are compared in lower case, so matching ignores case. With prefix "o_" it looks
        ''' for "o_operatorcode"; a column that is not found is stored as -1.
        ''' </summary>
        Public Sub New(ByVal drReader As SqlClient.SqlDataReader, Optional ByVal strFieldPrefix As String = Nothing)
            Dim lstFieldNames As List(Of String) = New List(Of String)

            For intField As Integer = 0 To (drReader.FieldCount - 1)
                lstFieldNames.Add(drReader.GetName(intField).ToLower())
            Next

            FieldOperatorCode = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "OperatorCode").ToLower())
            FieldRegister = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "Register").ToLower())
            FieldLastSeenUTC = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "LastSeenUTC").ToLower())
        End Sub

    End Class

    ''' <summary>
    ''' Wraps a name in brackets and doubles any closing bracket inside it, so "a]b" becomes
    ''' "[a]]b]".
    ''' </summary>
    Protected Shared Function EscapeSqlName(ByVal strName As String) As String
        Return ("[" & strName.Replace("]", "]]") & "]")
    End Function

    ' Static method to insert a new record into the OperatorLoggedIn table
    Public Shared Sub LogInOperator(intOperatorCode As String, strRegister As String, scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing)
        ' Sets LastSeenUTC from the server clock with GETUTCDATE, not from the client. The command
        ' is given a 5-second timeout, and the parameters are bound by name, so their order does
        ' not matter.
        Dim strSQL As String = "INSERT INTO [OperatorLoggedIn] ([OperatorCode], [Register], [LastSeenUTC]) VALUES (@OperatorCode, @Register, GETUTCDATE())"

        Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = 5
            scCommand.Parameters.Add("@Register", SqlDbType.VarChar).Value = strRegister
            scCommand.Parameters.Add("@OperatorCode", SqlDbType.Int).Value = intOperatorCode
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ' Static method to update LastSeenUTC for a record in the OperatorLoggedIn table by OperatorCode and Register
    ' and delete records older than 1 minute
    Public Shared Function UpdateOperatorLoggedIn(intOperatorCode As Integer, strRegister As String, scConnection As SqlClient.SqlConnection) As Boolean
        ' Opens its own transaction on the connection, so the connection must be open and must
        ' have no other transaction in progress.
        Dim strSQL As String
        Dim intRowsAffected As Integer

        Using trnTransaction As SqlClient.SqlTransaction = scConnection.BeginTransaction()

            ' The caller's own row is refreshed before the purge below, so even a row last seen 90
            ' seconds ago survives when its owner calls in.
            strSQL = "UPDATE [OperatorLoggedIn] SET [LastSeenUTC] = GETUTCDATE() WHERE [Register] = @Register AND [OperatorCode] = @OperatorCode"

            Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, trnTransaction)
                scCommand.CommandTimeout = 5
                scCommand.Parameters.Add("@Register", SqlDbType.VarChar).Value = strRegister
                scCommand.Parameters.Add("@OperatorCode", SqlDbType.Int).Value = intOperatorCode
                intRowsAffected = scCommand.ExecuteNonQuery()
            End Using

            ' Removes every row not seen within the last minute, across all operators and
            ' registers.
            strSQL = "DELETE FROM [OperatorLoggedIn] WHERE [LastSeenUTC] < DATEADD(minute, -1, GETUTCDATE())"

            Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, trnTransaction)
                scCommand.CommandTimeout = 5
                scCommand.ExecuteNonQuery()
            End Using

            ' The update and the purge commit together. If either throws, the transaction is
            ' disposed without a commit and both are undone.
            trnTransaction.Commit()
        End Using

        ' True when a matching row existed and was refreshed; False when none matched, for example
        ' after an earlier purge had already removed it.
        Return intRowsAffected > 0
    End Function

    ' Static method to retrieve a list of terminals that a specific user has logged in (from most recent to least recent using LastSeenUTC)
    ' First delete older entries using LastSeenUTC (1 minute)
    Public Shared Function GetOperatorLoggedInTerminals(intOperatorCode As String, scConnection As SqlClient.SqlConnection) As List(Of String)
        ' Returns the registers for one operator, most recently seen first, and an empty list when
        ' none remain.
        Dim strSQL As String
        Dim lstTerminals As New List(Of String)

        Using trnTransaction As SqlClient.SqlTransaction = scConnection.BeginTransaction()
            ' Purging first means only rows seen within the last minute can appear in the result.
            strSQL = "DELETE FROM [OperatorLoggedIn] WHERE [LastSeenUTC] < DATEADD(minute, -1, GETUTCDATE())"

            Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, trnTransaction)
                scCommand.CommandTimeout = 5
                scCommand.ExecuteNonQuery()
            End Using

            ' Ordering by LastSeenUTC descending puts the register last refreshed at index 0.
            strSQL = "SELECT [Register] FROM [OperatorLoggedIn] WHERE [OperatorCode] = @OperatorCode ORDER BY [LastSeenUTC] DESC"

            Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, trnTransaction)
                scCommand.CommandTimeout = 5
                scCommand.Parameters.Add("@OperatorCode", SqlDbType.Int).Value = intOperatorCode

                Using drReader As SqlClient.SqlDataReader = scCommand.ExecuteReader()
                    Try
                        While drReader.Read()
                            lstTerminals.Add(CStr(drReader(0)))
                        End While
                    Finally
                        drReader.Close()
                    End Try
                End Using
            End Using
            trnTransaction.Commit()
        End Using

        Return lstTerminals
    End Function

    ' Static method to delete the OperatorLoggedIn records for a specific user and terminal
    ' First delete older entries using LastSeenUTC (1 minute)
    Public Shared Sub LogOffUser(intOperatorCode As String, strRegister As String, scConnection As SqlClient.SqlConnection)
        ' Removes one operator's row for one register, after first running the same one-minute
        ' purge, within a single transaction.
        Dim strSQL As String

        Using trnTransaction As SqlClient.SqlTransaction = scConnection.BeginTransaction()
            strSQL = "DELETE FROM [OperatorLoggedIn] WHERE [LastSeenUTC] < DATEADD(minute, -1, GETUTCDATE())"

            Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, trnTransaction)
                scCommand.CommandTimeout = 5
                scCommand.ExecuteNonQuery()
            End Using

            ' Deleting a row that is absent, or that the purge already removed, affects no rows
            ' and raises no error.
            strSQL = "DELETE FROM [OperatorLoggedIn] WHERE [Register] = @Register AND [OperatorCode] = @OperatorCode"

            Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, trnTransaction)
                scCommand.CommandTimeout = 5
                scCommand.Parameters.Add("@Register", SqlDbType.VarChar).Value = strRegister
                scCommand.Parameters.Add("@OperatorCode", SqlDbType.Int).Value = intOperatorCode
                scCommand.ExecuteNonQuery()
            End Using

            trnTransaction.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Asynchronous version of GetCount; it uses the same unfiltered COUNT(*) command.
    ''' </summary>
    Public Shared Async Function GetCountAsync(ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of Integer)
        Using scCommand As SqlClient.SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return CType(Await LoadFromScalarAsync(scCommand), Integer)
        End Using
    End Function

    ''' <summary>
    ''' Asynchronous version of LoadAll; it uses the same positional reader constructor.
    ''' </summary>
    Public Shared Async Function LoadAllAsync(ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of List(Of DbPcsOperatorLoggedIn))
        Using scCommand As SqlClient.SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return Await LoadFromCommandListAsync(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Same choice between insert and update as Save; the flags are cleared only after the awaited
    ''' command succeeds.
    ''' </summary>
    Public Async Function SaveAsync(ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Task
        If (m_blnIsNew = True) Then
            Using scCommand As SqlClient.SqlCommand = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scCommand)
                Await scCommand.ExecuteNonQueryAsync()

                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        ElseIf (m_blnIsDirty = True) Then
            Using scCommand As SqlClient.SqlCommand = CreateUpdate(scConnection, stTransaction)
                SetParamsUpdate(scCommand)
                Await scCommand.ExecuteNonQueryAsync()

                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        End If

    End Function

    ''' <summary>
    ''' Asynchronous form of Delete; records that are still new are skipped.
    ''' </summary>
    Public Async Function DeleteAsync(ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Task
        If (m_blnIsNew = False) Then
            Using scCommand As SqlClient.SqlCommand = CreateDelete(scConnection, stTransaction)
                SetParamsDelete(scCommand)
                Await scCommand.ExecuteNonQueryAsync()
            End Using
        End If
    End Function

    ''' <summary>
    ''' Filters to new or dirty records before the merge, exactly as the synchronous Save over a
    ''' list.
    ''' </summary>
    Public Shared Async Function SaveAsync(ByVal lstRecords As List(Of DbPcsOperatorLoggedIn), ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of Changes)
        Dim llstUpdated As LinkedList(Of DbPcsOperatorLoggedIn) = New LinkedList(Of DbPcsOperatorLoggedIn)

        For Each Record As DbPcsOperatorLoggedIn In lstRecords
            If (Record.m_blnIsNew = True OrElse Record.m_blnIsDirty = True) Then
                llstUpdated.AddLast(Record)
            End If
        Next

        Return Await BulkMergeAsync(llstUpdated.ToArray(), True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Like Sync, it deletes every table row whose key is not in the list, so an empty list empties
    ''' the table.
    ''' </summary>
    Public Shared Async Function SyncAsync(ByVal lstRecords As List(Of DbPcsOperatorLoggedIn), ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of Changes)
        Return Await BulkMergeAsync(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Returns the number of table rows removed by the join delete.
    ''' </summary>
    Public Shared Async Function DeleteAsync(ByVal lstRecords As List(Of DbPcsOperatorLoggedIn), ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of Integer)
        Return Await BulkDeleteAsync(lstRecords.ToArray(), scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Follows BulkMerge's create, upload, merge, drop order, and applies the same rule about
    ''' skipping the drop after a failure inside a caller transaction.
    ''' </summary>
    Protected Shared Async Function BulkMergeAsync(ByVal atRecords As DbPcsOperatorLoggedIn(), ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As Task(Of Changes)
        Dim oResult As Changes
        Dim exError As Exception = Nothing

        Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)

        Try
            Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)

            Using scCommand As SqlClient.SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                oResult = Await ProcessMergeAsync(atRecords, scCommand, scConnection, stTransaction)
            End Using
        Catch ex As Exception
            exError = ex
        Finally
            ' The drop in the Finally block runs synchronously through DropSourceTempTable.
            If (exError Is Nothing OrElse stTransaction Is Nothing) Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try

        If (exError IsNot Nothing) Then
            Throw exError
        End If

        For Each Record As DbPcsOperatorLoggedIn In atRecords
            Record.m_blnIsNew = False
            Record.m_blnIsDirty = False
        Next

        Return oResult
    End Function

    ''' <summary>
    ''' Follows BulkDelete step for step, using the awaitable bulk copy and execute calls.
    ''' </summary>
    Protected Shared Async Function BulkDeleteAsync(ByVal atRecords As DbPcsOperatorLoggedIn(), ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As Task(Of Integer)
        Dim intDeleted As Integer
        Dim exError As Exception = Nothing

        Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)

        Try
            Using dtSource As DataTable = CreateBulkDeleteTable()
                Dim drSourceRow As DataRow

                For Each Record As DbPcsOperatorLoggedIn In atRecords
                    drSourceRow = dtSource.NewRow()
                    Record.SetRowDelete(drSourceRow)
                    dtSource.Rows.Add(drSourceRow)
                Next

                Using sbcBulkCopy As New SqlClient.SqlBulkCopy(scConnection, SqlClient.SqlBulkCopyOptions.Default, stTransaction)
                    sbcBulkCopy.DestinationTableName = "#Source"

                    For Each dcColumn As DataColumn In dtSource.Columns
                        sbcBulkCopy.ColumnMappings.Add(New SqlClient.SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                    Next

                    Await sbcBulkCopy.WriteToServerAsync(dtSource)
                End Using
            End Using

            Using scCommand As SqlClient.SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                intDeleted = Await scCommand.ExecuteNonQueryAsync()
            End Using
        Catch ex As Exception
            exError = ex
        Finally
            ' The same cleanup rule as the other bulk paths: skip the drop only when a failure
            ' occurred inside a caller-supplied transaction.
            If (exError Is Nothing OrElse stTransaction Is Nothing) Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try

        If (exError IsNot Nothing) Then
            Throw exError
        End If

        Return intDeleted
    End Function

    ''' <summary>
    ''' Counts the actions in the MERGE output exactly as ProcessMerge does, reading rows
    ''' asynchronously.
    ''' </summary>
    Protected Shared Async Function ProcessMergeAsync(ByVal atRecords As DbPcsOperatorLoggedIn(), ByVal scMerge As SqlClient.SqlCommand, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As Task(Of Changes)
        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer

        Using drReader As SqlClient.SqlDataReader = Await scMerge.ExecuteReaderAsync()
            Try
                While Await drReader.ReadAsync()
                    Select Case CStr(drReader(0)).ToLowerInvariant()
                        Case "insert" : intInserted = intInserted + 1
                        Case "update" : intUpdated = intUpdated + 1
                        Case "delete" : intDeleted = intDeleted + 1
                    End Select
                End While
            Finally
                drReader.Close()
            End Try
        End Using

        Return New Changes(intInserted, intUpdated, intDeleted)
    End Function

    ''' <summary>
    ''' Builds the same DataTable as UploadMergeRecordsToTemp and sends it with an awaited bulk
    ''' copy.
    ''' </summary>
    Protected Shared Async Function UploadMergeRecordsToTempAsync(ByVal atRecords As DbPcsOperatorLoggedIn(), ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As Task
        Dim drSourceRow As DataRow

        Using dtSource As DataTable = CreateBulkMergeTable()

            For Each Record As DbPcsOperatorLoggedIn In atRecords
                drSourceRow = dtSource.NewRow()
                Record.SetRowMerge(drSourceRow)
                dtSource.Rows.Add(drSourceRow)
            Next

            Using sbcBulkCopy As New SqlClient.SqlBulkCopy(scConnection, SqlClient.SqlBulkCopyOptions.Default, stTransaction)
                sbcBulkCopy.DestinationTableName = "#Source"

                For Each dcColumn As DataColumn In dtSource.Columns
                    sbcBulkCopy.ColumnMappings.Add(New SqlClient.SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                Next

                Await sbcBulkCopy.WriteToServerAsync(dtSource)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Issues the same CREATE TABLE as CreateMergeSourceTempTable; the two texts must stay
    ''' identical for the bulk-copy mappings to hold.
    ''' </summary>
    Protected Shared Async Function CreateMergeSourceTempTableAsync(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As Task
        Dim strSQL As String = "CREATE TABLE [#Source] ([OperatorCode] SMALLINT, [Register] NVARCHAR(MAX), [LastSeenUTC] DATETIME2(7), [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"

        Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Creates the same two-column staging table as CreateDeleteSourceTempTable.
    ''' </summary>
    Protected Shared Async Function CreateDeleteSourceTempTableAsync(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As Task
        Dim strSQL As String = "CREATE TABLE [#Source] ([OperatorCode] SMALLINT, [Register] NVARCHAR(MAX))"

        Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' An awaitable form of DropSourceTempTable with the same statement and timeout.
    ''' </summary>
    Protected Shared Async Function DropSourceTempTableAsync(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As Task
        Dim strSQL As String = "DROP TABLE [#Source]"

        Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Returns the first column of the first row, or Nothing when there is no row.
    ''' </summary>
    Protected Shared Async Function LoadFromScalarAsync(ByVal scCommand As SqlClient.SqlCommand) As Task(Of Object)
        Return Await scCommand.ExecuteScalarAsync()
    End Function

    ''' <summary>
    ''' Returns Nothing when no row is read; otherwise it builds a record from the first row, by
    ''' position.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandAsync(ByVal scCommand As SqlClient.SqlCommand) As Task(Of DbPcsOperatorLoggedIn)
        Dim oResult As DbPcsOperatorLoggedIn = Nothing

        Using drReader As SqlClient.SqlDataReader = Await scCommand.ExecuteReaderAsync()
            Try
                If (Await drReader.ReadAsync() = True) Then
                    oResult = New DbPcsOperatorLoggedIn(drReader)
                End If
            Finally
                drReader.Close()
            End Try
        End Using

        Return oResult
    End Function

    ''' <summary>
    ''' Builds one record per row with the positional constructor, and returns an empty list when
    ''' there are none.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandListAsync(ByVal scCommand As SqlClient.SqlCommand) As Task(Of List(Of DbPcsOperatorLoggedIn))
        Dim lstResults As List(Of DbPcsOperatorLoggedIn) = New List(Of DbPcsOperatorLoggedIn)

        Using drReader As SqlClient.SqlDataReader = Await scCommand.ExecuteReaderAsync()
            Try
                While Await drReader.ReadAsync() = True
                    lstResults.Add(New DbPcsOperatorLoggedIn(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using

        Return lstResults
    End Function

End Class
