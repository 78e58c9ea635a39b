' Runs the synchronous bulk paths. Records are copied into a session temp table named #Source with
' SqlBulkCopy, and a single MERGE or joined DELETE then applies them to PosProductOptionItems.
' BulkMerge and BulkDelete own the create, upload, run and drop order. UploadMergeRecordsToTemp
' and ProcessMerge do the copying and the counting, while the DataTable builders fix the
' client-side column layout that the row setters fill by index. Because #Source is a local temp
' table, all steps must run on the same open connection and, when one is given, the same
' transaction.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient

Partial Public Class DbPcsPosProductOptionItem

    ''' <summary>
    ''' #Source is created outside the Try, so a failed create is not followed by a DROP of a table
    ''' that was never made; after that, any error is held, cleanup runs, and the error is rethrown.
    ''' blnInsert, blnUpdate and blnDelete choose which WHEN clauses CreateBulkMerge writes.
    ''' </summary>
    Protected Shared Function BulkMerge(ByVal atRecords() As DbPcsPosProductOptionItem, ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Changes
        Dim oChanges As Changes
        Dim lexError As Exception = Nothing

        CreateMergeSourceTempTable(scConnection, stTransaction)

        Try
            UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)

            Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                oChanges = ProcessMerge(atRecords, scMerge, scConnection, stTransaction)
            End Using
        Catch ex As Exception
            lexError = ex
        Finally
            ' Outside a transaction the table is always dropped; inside one it is dropped only
            ' when no error occurred.
            If lexError Is Nothing OrElse stTransaction Is Nothing Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try

        If lexError IsNot Nothing Then
            Throw lexError
        End If

        ' Reached only on success, so a failed merge leaves the records' flags as they were and
        ' the same batch can be saved again.
        For Each recWrk As DbPcsPosProductOptionItem In atRecords
            recWrk.m_blnIsNew = False
            recWrk.m_blnIsDirty = False
        Next

        Return oChanges
    End Function

    ''' <summary>
    ''' Returns the DELETE's rows-affected count, which is lower than the number of keys when some
    ''' have no row.
    ''' </summary>
    Protected Shared Function BulkDelete(ByVal atRecords() As DbPcsPosProductOptionItem, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Integer
        Dim lngRecords As Integer
        Dim TstException As Exception = Nothing

        CreateDeleteSourceTempTable(scConnection, stTransaction)

        Try
            Using dtWrk As DataTable = CreateBulkDeleteTable()
                ' Upload the records to the temp table
                Dim drWrk As DataRow

                For Each recWrk As DbPcsPosProductOptionItem In atRecords
                    drWrk = dtWrk.NewRow()
                    recWrk.SetRowDelete(drWrk)
                    dtWrk.Rows.Add(drWrk)
                Next

                Using bcCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    bcCopy.DestinationTableName = "#Source"

                    For Each dcWrk As DataColumn In dtWrk.Columns
                        bcCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcWrk.ColumnName, dcWrk.ColumnName))
                    Next

                    bcCopy.WriteToServer(dtWrk)
                End Using
            End Using

            Using scDelete As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                lngRecords = scDelete.ExecuteNonQuery()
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

    Protected Shared Function ProcessMerge(ByVal atRecords() As DbPcsPosProductOptionItem, ByVal scMerge As SqlCommand, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Changes
        Dim intInserted, intUpdated, intDeleted As Integer

        Using drReader As SqlDataReader = scMerge.ExecuteReader()
            Try
                While drReader.Read()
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
                drReader.Close()
            End Try
        End Using

        Return New Changes(intInserted, intUpdated, intDeleted)
    End Function

    ''' <summary>
    ''' Rows are added in array order, so the server numbers them 0, 1, 2 and so on in
    ''' __RecordIndex__.
    ''' </summary>
    Protected Shared Sub UploadMergeRecordsToTemp(ByVal atRecords() As DbPcsPosProductOptionItem, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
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

                bcCopy.WriteToServer(dtWrk)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Must stay in step with CreateBulkMergeTable, whose columns are copied into these by name,
    ''' and with the MERGE, which reads each of these columns.
    ''' </summary>
    Protected Shared Sub CreateMergeSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        Dim strSource As String = "CREATE TABLE [#Source] (" _
            & "[PosProductOptionItemID] UNIQUEIDENTIFIER, [PosProductOptionID] UNIQUEIDENTIFIER, [PosProductOptionItemOrder] INT, [PosProductOptionItemName] NVARCHAR(MAX), [ProductCode] VARCHAR(MAX), " _
            & "[__RecordIndex__] BIGINT IDENTITY(0, 1), " _
            & "[__MODIFIED__] BIT NOT NULL" _
            & ")"

        Using cmdCreateSource As New SqlCommand(strSource, scConnection, stTransaction)
            cmdCreateSource.CommandTimeout = SQLTIMEOUT

            cmdCreateSource.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Holds only the key column that CreateBulkDelete joins on.
    ''' </summary>
    Protected Shared Sub CreateDeleteSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        Dim strSource As String = "CREATE TABLE [#Source] (" _
            & "[PosProductOptionItemID] UNIQUEIDENTIFIER" _
            & ")"

        Using cmdCreateSource As New SqlCommand(strSource, scConnection, stTransaction)
            cmdCreateSource.CommandTimeout = SQLTIMEOUT

            cmdCreateSource.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Fails if #Source does not exist on this connection.
    ''' </summary>
    Protected Shared Sub DropSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        Dim strSource As String = "DROP TABLE [#Source]"

        Using cmdDropSource As New SqlCommand(strSource, scConnection, stTransaction)
            cmdDropSource.CommandTimeout = SQLTIMEOUT

            cmdDropSource.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Columns follow the index order SetRowMerge uses, 0 to 5. The table name plays no part in the
    ''' bulk copy, whose destination is set separately.
    ''' </summary>
    Protected Shared Function CreateBulkMergeTable() As DataTable
        Dim dtTable As New DataTable("PosProductOptionItems")
        dtTable.Columns.Add("PosProductOptionItemID", GetType(Guid))
        dtTable.Columns.Add("PosProductOptionID", GetType(Guid))
        dtTable.Columns.Add("PosProductOptionItemOrder", GetType(Int32))
        dtTable.Columns.Add("PosProductOptionItemName", GetType(String))
        dtTable.Columns.Add("ProductCode", GetType(String))
        dtTable.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        Return dtTable
    End Function

    ''' <summary>
    ''' A single key column, filled by SetRowDelete at index 0.
    ''' </summary>
    Protected Shared Function CreateBulkDeleteTable() As DataTable
        Dim dtTable As New DataTable("PosProductOptionItems")
        dtTable.Columns.Add("PosProductOptionItemID", GetType(Guid))
        Return dtTable
    End Function

End Class
