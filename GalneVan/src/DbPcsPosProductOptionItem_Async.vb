' Provides awaitable counterparts of the loading, saving and bulk operations, issuing the same SQL
' through the shared command builders but awaiting each database call. The bulk paths run a fixed
' sequence on one connection: create the #Source temp table, bulk copy the records into it, run a
' MERGE or joined DELETE against it, then drop it. ProcessMergeAsync turns the MERGE's output rows
' into a Changes count, and the loaders build records with the positional reader constructor.
' Record flags change only after the awaited database work has finished without error.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient
Imports System.Threading.Tasks

Partial Public Class DbPcsPosProductOptionItem

    ' Record Counters

    Public Shared Async Function GetCountAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        Dim integSqlWrk As Integer

        Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            ' COUNT(*) arrives as a boxed Integer, which CInt unboxes.
            integSqlWrk = CInt(Await LoadFromScalarAsync(scCommand))
        End Using

        Return integSqlWrk
    End Function

    ' Record Selectors

    Public Shared Async Function LoadAllAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of List(Of DbPcsPosProductOptionItem))
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            ' Return Await finishes inside the Using block, so the command is disposed only after
            ' the list has been fully read.
            Return Await LoadFromCommandListAsync(scCommand)
        End Using
    End Function

    Public Shared Async Function LoadByIDAsync(ByVal gPosProductOptionItemID As Guid, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of DbPcsPosProductOptionItem)
        Using scCommand As SqlCommand = CreateSelect(
            {"[PosProductOptionItemID] = @PosProductOptionItemID"},
            {CreateParam("@PosProductOptionItemID", SqlDbType.UniqueIdentifier, gPosProductOptionItemID)},
            Nothing, scConnection, stTransaction)

            Return Await LoadFromCommandAsync(scCommand)
        End Using
    End Function

    ' Record Save

    Public Async Function SaveAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task
        ' Same decision as Save: insert when new, update only when dirty, and leave both flags as
        ' they were if the awaited command throws.
        If m_blnIsNew Then
            Using scInsert As SqlCommand = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scInsert)
                Await scInsert.ExecuteNonQueryAsync()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        Else
            If m_blnIsDirty Then
                Using scUpdate As SqlCommand = CreateUpdate(scConnection, stTransaction)
                    SetParamsUpdate(scUpdate)
                    Await scUpdate.ExecuteNonQueryAsync()
                    m_blnIsNew = False
                    m_blnIsDirty = False
                End Using
            End If
        End If
    End Function

    Public Async Function DeleteAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task
        ' A record that was never inserted sends no command.
        If Not m_blnIsNew Then
            Using scDelete As SqlCommand = CreateDelete(scConnection, stTransaction)
                SetParamsDelete(scDelete)
                Await scDelete.ExecuteNonQueryAsync()
            End Using
        End If
    End Function

    ''' <summary>
    ''' Same filtering as Save: only new or dirty records reach the merge, and deletion is disabled.
    ''' </summary>
    Public Shared Async Function SaveAsync(ByVal lstRecords As List(Of DbPcsPosProductOptionItem), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
        Dim llRecords As New LinkedList(Of DbPcsPosProductOptionItem)

        For Each lrecWrk As DbPcsPosProductOptionItem In lstRecords
            If lrecWrk.m_blnIsNew OrElse lrecWrk.m_blnIsDirty Then
                llRecords.AddLast(lrecWrk)
            End If
        Next

        Return Await BulkMergeAsync(
            llRecords.ToArray(),
            True, True, False,
            scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' As with Sync, every table row whose key is missing from the list is deleted, and an empty
    ''' list removes them all.
    ''' </summary>
    Public Shared Async Function SyncAsync(ByVal lstRecords As List(Of DbPcsPosProductOptionItem), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
        Return Await BulkMergeAsync(
            lstRecords.ToArray(),
            True, True, True,
            scConnection, stTransaction)
    End Function

    Public Shared Async Function DeleteAsync(ByVal lstRecords As List(Of DbPcsPosProductOptionItem), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        Return Await BulkDeleteAsync(
            lstRecords.ToArray(),
            scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' The temp table is created before the Try, so if creating it fails the error propagates with
    ''' no DROP attempted. Any later error is caught and held, cleanup runs, and then it is
    ''' rethrown.
    ''' </summary>
    Protected Shared Async Function BulkMergeAsync(ByVal atRecords() As DbPcsPosProductOptionItem, ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Changes)
        Dim oChanges As Changes
        Dim lexError As Exception = Nothing

        Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)

        Try
            Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)

            Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                oChanges = Await ProcessMergeAsync(atRecords, scMerge, scConnection, stTransaction)
            End Using
        Catch ex As Exception
            lexError = ex
        Finally
            ' With no transaction, #Source is dropped whether or not the merge failed; inside a
            ' caller's transaction it is dropped only on success, so a failed merge leaves the
            ' temp table on the connection.
            If lexError Is Nothing OrElse stTransaction Is Nothing Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try

        If lexError IsNot Nothing Then
            Throw lexError
        End If

        ' Reached only after the merge ran without error, so every uploaded record is marked
        ' existing and clean; records that were not in the array keep their flags.
        For Each recWrk As DbPcsPosProductOptionItem In atRecords
            recWrk.m_blnIsNew = False
            recWrk.m_blnIsDirty = False
        Next

        Return oChanges
    End Function

    ''' <summary>
    ''' Builds the key table inline, copies the keys into #Source, then deletes every target row
    ''' joined to them. The result is the DELETE's rows-affected count, which is lower than the
    ''' number of keys when some have no row.
    ''' </summary>
    Protected Shared Async Function BulkDeleteAsync(ByVal atRecords() As DbPcsPosProductOptionItem, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Integer)
        Dim lngRecords As Integer
        Dim TstException As Exception = Nothing

        Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)

        Try
            Using dtWrk As DataTable = CreateBulkDeleteTable()
                ' Upload the records to the temp table
                Dim drWrk As DataRow

                For Each recWrk As DbPcsPosProductOptionItem In atRecords
                    drWrk = dtWrk.NewRow()
                    recWrk.SetRowDelete(drWrk)
                    dtWrk.Rows.Add(drWrk)
                Next

                ' Mapping by column name ties the DataTable's single key column to #Source's key
                ' column.
                Using bcCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    bcCopy.DestinationTableName = "#Source"

                    For Each dcWrk As DataColumn In dtWrk.Columns
                        bcCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcWrk.ColumnName, dcWrk.ColumnName))
                    Next

                    Await bcCopy.WriteToServerAsync(dtWrk)
                End Using
            End Using

            Using scDelete As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                lngRecords = Await scDelete.ExecuteNonQueryAsync()
            End Using

        Catch ex As Exception
            TstException = ex
        Finally
            If TstException Is Nothing OrElse stTransaction Is Nothing Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try

        If TstException IsNot Nothing Then
            Throw TstException
        End If

        Return lngRecords
    End Function

    ''' <summary>
    ''' Counts one per OUTPUT row by its $action value, which SQL Server reports as INSERT, UPDATE
    ''' or DELETE; lowercasing makes the match ignore case, and any other value is skipped. Example:
    ''' output rows INSERT, UPDATE, UPDATE give Changes(1, 2, 0) with Total 3. Matched rows whose
    ''' __MODIFIED__ flag is 0 produce no output row and are not counted.
    ''' </summary>
    Protected Shared Async Function ProcessMergeAsync(ByVal atRecords() As DbPcsPosProductOptionItem, ByVal scMerge As SqlCommand, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Changes)
        Dim intInserted, intUpdated, intDeleted As Integer

        Using drReader As SqlDataReader = Await scMerge.ExecuteReaderAsync()
            Try
                While Await drReader.ReadAsync()
                    Select Case CStr(drReader.Item(0)).ToLowerInvariant()
                        Case "insert"
                            intInserted += 1
                        Case "update"
                            intUpdated += 1
                        Case "delete"
                            intDeleted += 1
                    End Select
                End While
            Finally
                ' Closing in Finally ends the reader even when a read throws.
                drReader.Close()
            End Try
        End Using

        Return New Changes(intInserted, intUpdated, intDeleted)
    End Function

    ''' <summary>
    ''' Rows are added in array order, and the server fills the IDENTITY column __RecordIndex__,
    ''' which the DataTable lacks, with 0, 1, 2 and so on in that order. Columns are mapped by name
    ''' because that missing column would otherwise shift the positions.
    ''' </summary>
    Protected Shared Async Function UploadMergeRecordsToTempAsync(ByVal atRecords() As DbPcsPosProductOptionItem, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        Using dtWrk As DataTable = CreateBulkMergeTable()
            ' Upload the records to the temp table
            Dim drWrk As DataRow

            For Each recWrk As DbPcsPosProductOptionItem In atRecords
                drWrk = dtWrk.NewRow()
                recWrk.SetRowMerge(drWrk)
                dtWrk.Rows.Add(drWrk)
            Next

            Using bcCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                bcCopy.DestinationTableName = "#Source"

                For Each dcWrk As DataColumn In dtWrk.Columns
                    bcCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcWrk.ColumnName, dcWrk.ColumnName))
                Next

                Await bcCopy.WriteToServerAsync(dtWrk)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' #Source is a local temp table tied to this connection's session, which is why every bulk
    ''' step must use the same connection. Column types match the single-row parameters: NVARCHAR
    ''' for the name and VARCHAR for the product code. __MODIFIED__ is NOT NULL, so every uploaded
    ''' row must carry a flag.
    ''' </summary>
    Protected Shared Async Function CreateMergeSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        Dim strSource As String = "CREATE TABLE [#Source] (" _
            & "[PosProductOptionItemID] UNIQUEIDENTIFIER, [PosProductOptionID] UNIQUEIDENTIFIER, [PosProductOptionItemOrder] INT, [PosProductOptionItemName] NVARCHAR(MAX), [ProductCode] VARCHAR(MAX), " _
            & "[__RecordIndex__] BIGINT IDENTITY(0, 1), " _
            & "[__MODIFIED__] BIT NOT NULL" _
            & ")"

        Using cmdCreateSource As New SqlCommand(strSource, scConnection, stTransaction)
            cmdCreateSource.CommandTimeout = SQLTIMEOUT

            Await cmdCreateSource.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Holds only the key, matching CreateBulkDeleteTable.
    ''' </summary>
    Protected Shared Async Function CreateDeleteSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        Dim strSource As String = "CREATE TABLE [#Source] (" _
            & "[PosProductOptionItemID] UNIQUEIDENTIFIER" _
            & ")"

        Using cmdCreateSource As New SqlCommand(strSource, scConnection, stTransaction)
            cmdCreateSource.CommandTimeout = SQLTIMEOUT

            Await cmdCreateSource.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Sends DROP TABLE for #Source, which fails if the table does not exist on this connection.
    ''' </summary>
    Protected Shared Async Function DropSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        Dim strSource As String = "DROP TABLE [#Source]"

        Using cmdDropSource As New SqlCommand(strSource, scConnection, stTransaction)
            cmdDropSource.CommandTimeout = SQLTIMEOUT

            Await cmdDropSource.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Returns the first column of the first row, leaving conversion to the caller.
    ''' </summary>
    Protected Shared Async Function LoadFromScalarAsync(ByVal scCommand As SqlCommand) As Task(Of Object)
        Return Await scCommand.ExecuteScalarAsync()
    End Function

    ''' <summary>
    ''' Reads at most one row, returning Nothing for an empty result.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandAsync(ByVal scCommand As SqlCommand) As Task(Of DbPcsPosProductOptionItem)
        Dim objRecord As DbPcsPosProductOptionItem = Nothing

        Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync()
            Try
                If Await drReader.ReadAsync() Then
                    objRecord = New DbPcsPosProductOptionItem(drReader)
                End If
            Finally
                drReader.Close()
            End Try
        End Using

        Return objRecord
    End Function

    ''' <summary>
    ''' Builds one record per row with the positional constructor, so the command must select the
    ''' five columns in CreateSelect's order; an empty result gives an empty list.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandListAsync(ByVal scCommand As SqlCommand) As Task(Of List(Of DbPcsPosProductOptionItem))
        Dim lstRecords As New List(Of DbPcsPosProductOptionItem)

        Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync()
            Try
                While Await drReader.ReadAsync()
                    lstRecords.Add(New DbPcsPosProductOptionItem(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using

        Return lstRecords
    End Function

End Class
