Imports System.ComponentModel
Imports System.Data.SqlClient

Partial Public Class DbPcsTransaction
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Load record by Database ID
    ''' </summary>
    ''' <param name="scConnection">SQL Connection</param>
    ''' <param name="stTransaction">SQL Transaction object (Optional)</param>
    Public Overloads Shared Async Function LoadByIDAsync(lngfldTransactionID As Long, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of DbPcsTransaction)
        Using cmdSelect = CreateSelect({"[fldTransactionID] = @fldTransactionID"},
                                       {CreateParam("@fldTransactionID", Data.SqlDbType.BigInt, lngfldTransactionID)},
                                       Nothing, scConnection, stTransaction)
            Return Await LoadFromCommandAsync(cmdSelect)
        End Using
    End Function

    ''' <summary>
    ''' Save the record (decide automatically whether to Insert or Update)
    ''' </summary>
    ''' <param name="scConnection">SQL Connection</param>
    ''' <param name="stTransaction">SQL Transaction object (Optional)</param>
    Public Overloads Async Function SaveAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task
        ' New records are inserted and read back their generated ID and row version. Existing
        ' records are updated only when dirty, so unchanged records cost no round trip.
        If m_blnIsNew Then
            Using cmdInsert = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(cmdInsert)
                Using rdrData = Await cmdInsert.ExecuteReaderAsync
                    Try
                        If Await rdrData.ReadAsync Then
                            ' The insert's first row carries the new ID in column 0 and the row
                            ' version in column 1. If no row comes back, both keep their old
                            ' values, but the flags below are still cleared.
                            Me.fldTransactionID = rdrData.Item(0)
                            Me.TransactionRowVersion = GetRowVersion(rdrData.Item(1))
                        End If
                    Finally
                        rdrData.Close()
                    End Try
                End Using
                ' Clearing IsNew makes later saves run an update and lets DeleteAsync reach the
                ' database.
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        Else
            If m_blnIsDirty Then
                Using cmdUpdate = CreateUpdate(scConnection, stTransaction)
                    SetParamsUpdate(cmdUpdate)
                    Using rdrData = Await cmdUpdate.ExecuteReaderAsync
                        Try
                            If Await rdrData.ReadAsync Then
                                ' The update returns only the new row version, in column 0, so the
                                ' stored version matches the row just written.
                                Me.TransactionRowVersion = GetRowVersion(rdrData.Item(0))
                            End If
                        Finally
                            rdrData.Close()
                        End Try
                    End Using
                    m_blnIsNew = False
                    m_blnIsDirty = False
                End Using
            End If
        End If
    End Function

    ''' <summary>
    ''' Delete the record from the Database (records not yet saved are skipped)
    ''' </summary>
    ''' <param name="scConnection">SQL Connection</param>
    ''' <param name="stTransaction">SQL Transaction object (Optional)</param>
    Public Overloads Async Function DeleteAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task
        ' A record that was never inserted has no row to delete, so no command is sent.
        If Not m_blnIsNew Then
            Using cmdDelete = CreateDelete(scConnection, stTransaction)
                SetParamsDelete(cmdDelete)
                Await cmdDelete.ExecuteNonQueryAsync
            End Using
        End If
    End Function

    ''' <summary>
    ''' Save a collection of records
    ''' </summary>
    ''' <param name="lstRecords">Collection of records</param>
    ''' <param name="scConnection">SQL Connection</param>
    ''' <param name="stTransaction">SQL Transaction object (Optional)</param>
    Public Overloads Shared Async Function SaveAsync(lstRecords As List(Of DbPcsTransaction), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
        Dim lnkRecords As New LinkedList(Of DbPcsTransaction)
        'Use LinkedList for faster inserts and deletes
        For Each dbRecord In lstRecords
            ' Unchanged records are left out, so the merge only touches rows that need writing. An
            ' empty or all-clean list still calls BulkMergeAsync with an empty array.
            If dbRecord.m_blnIsNew OrElse dbRecord.m_blnIsDirty Then
                lnkRecords.AddLast(dbRecord)
            End If
        Next
        ' Only the last flag differs from SyncAsync.
        Return Await BulkMergeAsync(lnkRecords.ToArray, True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Synchronize all Database records with the cache, insert missing and delete extra records from the Database
    ''' </summary>
    ''' <param name="lstRecords">Cache, collection of records</param>
    ''' <param name="scConnection">SQL Connection</param>
    ''' <param name="stTransaction">SQL Transaction object (Optional)</param>
    Public Overloads Shared Async Function SyncAsync(lstRecords As List(Of DbPcsTransaction), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
        ' Every record is passed, unchanged ones included, because the whole list is the reference
        ' the database is synchronised to.
        Return Await BulkMergeAsync(lstRecords.ToArray, True, True, True, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Delete a collection of records
    ''' </summary>
    ''' <param name="lstRecords">Collection of records</param>
    ''' <param name="scConnection">SQL Connection</param>
    ''' <param name="stTransaction">SQL Transaction object (Optional)</param>
    Public Overloads Shared Async Function DeleteAsync(lstRecords As List(Of DbPcsTransaction), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        Return Await BulkDeleteAsync(lstRecords.ToArray, scConnection, stTransaction)
    End Function


End Class
