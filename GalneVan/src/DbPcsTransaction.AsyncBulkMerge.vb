' Performs set-based writes of many DbPcsTransaction records through a temporary #Source table, on
' the given connection and optional transaction. For a merge, records become DataRows, are
' bulk-copied into #Source, and the command from CreateBulkMerge is run. Its output rows are read
' back to store generated IDs and row versions on the records and to count each kind of change. A
' delete follows the same upload path but returns the delete command's affected row count. Each
' operation creates the temp table first, then uploads, runs its command, and drops the table.
#Disable Warning CS1591, BC42353, BC42354, BC42355, BC42356, BC42357, BC42358, BC42359
Option Explicit On
Option Infer Off
Option Strict On
Imports Valtatia.Logging
Imports System.ComponentModel
Imports System.Data.SqlClient

Partial Public Class DbPcsTransaction : Implements INotifyPropertyChanged


    ''' <summary>
    ''' Returns the insert, update and delete counts from the merge. The temp table is created
    ''' before the Try, so a failure there propagates directly and no drop is attempted.
    ''' </summary>
    Protected Shared Async Function BulkMergeAsync(atRecords() As DbPcsTransaction, blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As Task(Of Changes)
        Dim exError As Exception = Nothing
        Dim ccChanges As DbPcsTransaction.Changes

        ' create merge source
        Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)

        Try
            ' upload data
            Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)

            ' create merge command
            Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)

                ' run merge
                ccChanges = Await ProcessMergeAsync(atRecords, scMerge, scConnection, stTransaction)
            End Using
        Catch ex As Exception
            ' The exception is held rather than thrown so the Finally block can decide on the
            ' drop. When a transaction is present and an error occurred, the drop is skipped and
            ' #Source is not dropped here.
            exError = ex
        Finally
            ' drop source
            If exError Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)

        End Try

        ' The captured error is raised only after the cleanup decision, so callers still see the
        ' failure.
        If exError IsNot Nothing Then Throw exError

        ' reset flags
        For Each dbRecord As DbPcsTransaction In atRecords
            ' Flags are cleared only after the whole merge succeeded. A failure leaves every
            ' record still marked new or dirty.
            dbRecord.m_blnIsNew = False
            dbRecord.m_blnIsDirty = False
        Next

        ' done                    
        Return ccChanges
    End Function


    ''' <summary>
    ''' Loads each record's key data through SetRowDelete into #Source, then runs the delete command
    ''' built by CreateBulkDelete. It shares the same error capture and temp-table drop rule as
    ''' BulkMergeAsync.
    ''' </summary>
    Protected Shared Async Function BulkDeleteAsync(atRecords() As DbPcsTransaction, scConnection As SqlConnection, stTransaction As SqlTransaction) As Task(Of Integer)
        Dim exError As Exception = Nothing
        Dim intResult As Integer

        ' create delete source
        Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)

        Try
            ' create table to copy
            Using tbDelete As DataTable = CreateBulkDeleteTable()

                ' create rows to copy
                For Each dbRecord As DbPcsTransaction In atRecords

                    ' create row
                    Dim drDelete As DataRow = tbDelete.NewRow

                    ' load row
                    dbRecord.SetRowDelete(drDelete)

                    ' add to table
                    tbDelete.Rows.Add(drDelete)
                Next

                ' copy records to server
                Using scCopier As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)

                    ' configure copy command
                    scCopier.DestinationTableName = "#Source"

                    ' create column mapper
                    For Each dcColumn As DataColumn In tbDelete.Columns
                        ' Columns are mapped by name, so the DataTable column names must match the
                        ' #Source column names rather than their positions.
                        scCopier.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                    Next

                    ' upload data
                    Await scCopier.WriteToServerAsync(tbDelete)
                End Using
            End Using

            ' create delete command
            Using scDelete As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                ' The returned value is the row count reported by ExecuteNonQueryAsync for the
                ' delete command.
                intResult = Await scDelete.ExecuteNonQueryAsync
            End Using
        Catch ex As Exception
            exError = ex
        Finally
            ' drop source
            If exError Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)

        End Try

        If exError IsNot Nothing Then Throw exError

        ' done                    
        Return intResult
    End Function


    ''' <summary>
    ''' Reads the merge command's result set row by row. Column 0 is the ID, column 1 the row
    ''' version bytes, column 2 the action name and column 3 an index into atRecords.
    ''' </summary>
    Protected Shared Async Function ProcessMergeAsync(atRecords() As DbPcsTransaction, scMerge As SqlCommand, scConnection As SqlConnection, stTransaction As SqlTransaction) As Task(Of DbPcsTransaction.Changes)
        Dim intInserts As Integer
        Dim intUpdates As Integer
        Dim intDeletes As Integer

        ' get merge data
        Using drMerge As SqlDataReader = Await scMerge.ExecuteReaderAsync()

            Try
                ' process results
                While Await drMerge.ReadAsync()
                    ' Rows with a null index are only counted and update no record. For example,
                    ' an index of 2 writes the ID and row version back to atRecords(2).
                    If drMerge.IsDBNull(3) = False Then

                        Dim intIndex As Integer = CInt(drMerge(3))

                        atRecords(intIndex).fldTransactionID = CType(drMerge(0), Long)
                        atRecords(intIndex).TransactionRowVersion = GetRowVersion(CType(drMerge(1), Byte()))
                    End If

                    ' The action is matched case-insensitively. Any value other than insert,
                    ' update or delete is read but not counted.
                    Select Case CStr(drMerge(2)).ToLowerInvariant

                        Case "insert" : intInserts += 1
                        Case "update" : intUpdates += 1
                        Case "delete" : intDeletes += 1

                    End Select
                End While
            Finally
                ' clean up
                drMerge.Close()

            End Try
        End Using

        ' done
        Return (New Changes(intInserts, intUpdates, intDeletes))
    End Function


    ''' <summary>
    ''' Turns each record into a row via SetRowMerge and bulk-copies them all into #Source in a
    ''' single write. #Source must already exist on this connection.
    ''' </summary>
    Protected Shared Async Function UploadMergeRecordsToTempAsync(atRecords() As DbPcsTransaction, scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
        ' create table to copy
        Using tbMerge As DataTable = CreateBulkMergeTable()

            ' create rows to copy
            For Each dbRecord As DbPcsTransaction In atRecords

                ' create row
                Dim drMerge As DataRow = tbMerge.NewRow

                ' load row
                dbRecord.SetRowMerge(drMerge)

                ' add to table
                tbMerge.Rows.Add(drMerge)
            Next

            ' copy records to server
            Using scCopier As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)

                ' configure copy command
                scCopier.DestinationTableName = "#Source"

                ' create column mapper
                For Each dcColumn As DataColumn In tbMerge.Columns
                    ' Mapping by column name keeps the copy independent of the column order in
                    ' #Source.
                    scCopier.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                Next

                ' upload data
                Await scCopier.WriteToServerAsync(tbMerge)
            End Using
        End Using
    End Function

End Class
#Enable Warning CS1591, BC42353, BC42354, BC42355, BC42356, BC42357, BC42358, BC42359
