' Wraps one row of the PosLoyaltyAppFiles table (an ID, a file name and the file's bytes) as a
' bindable object that raises change notifications, and loads or saves sets of these objects over
' an open SqlConnection. Load returns every row as a BindingList, and LoadDictionary keys the rows
' by file name. Save runs inside one transaction: it locks and reads the IDs already stored,
' inserts objects that have no ID under a new Guid, updates objects that have one, and deletes
' stored rows whose IDs are not in the list. If anything throws, the IDs that call assigned are
' cleared again, so those objects still count as unsaved, and the exception is rethrown.
Imports System.ComponentModel
Imports System.Data.SqlClient

Public Class LoyaltyAppFile
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Nothing marks an object that is not stored yet. Only the reader constructor and Save set
    ''' this field.
    ''' </summary>
    Private m_gPosLoyaltyAppFileID As Guid? = Nothing
    Private m_strFileName As String = String.Empty
    Private m_abytFileData() As Byte

    Public ReadOnly Property PosLoyaltyAppFileID As Guid?
        Get
            Return m_gPosLoyaltyAppFileID
        End Get
    End Property


    Public Property FileName As String
        Get
            Return m_strFileName
        End Get
        Set(value As String)
            ' Object.Equals compares the two strings by value and handles Nothing, so assigning
            ' the same name again raises no event.
            If Not Object.Equals(m_strFileName, value) Then
                m_strFileName = value
                OnPropertyChanged("FileName")
            End If
        End Set
    End Property

    <Browsable(False)>
    Public Property FileData As Byte()
        Get
            Return m_abytFileData
        End Get
        Set(value As Byte())
            ' Unlike FileName, this setter has no equality check, so every assignment raises three
            ' events. The two size properties are derived from the data, so bound views must be
            ' told to refresh them too.
            m_abytFileData = value
            OnPropertyChanged("FileData")
            OnPropertyChanged("FileSize")
            OnPropertyChanged("FileSizeRaw")
        End Set
    End Property

    ''' <summary>
    ''' Divides the byte count by 1024 until it is below 1024, counting the divisions to choose the
    ''' suffix. For example, 1,572,864 bytes becomes 1536, then 1.5, with order 2, and Int(1.5)
    ''' gives "1 Mb". FileData must be set before this is read.
    ''' </summary>
    Public ReadOnly Property FileSize As String
        Get
            Dim dblSize As Double = FileData.Length
            Dim nOrder As Integer

            While dblSize >= 1024.0
                dblSize = dblSize / 1024.0
                nOrder += 1
            End While

            Return [Int](dblSize) & (New String() {"", " Kb", " Mb", "Gb"})(nOrder)
        End Get
    End Property

    Public ReadOnly Property FileSizeRaw As Integer
        Get
            Return FileData.Length
        End Get
    End Property

    ''' <summary>
    ''' Reads columns by position (0 ID, 1 name, 2 data), which matches the column order of the
    ''' SELECT in Load and LoadDictionary.
    ''' </summary>
    Private Sub New(drReader As SqlDataReader)
        m_gPosLoyaltyAppFileID = CType(drReader(0), Guid)
        FileName = CStr(drReader(1))
        FileData = CType(drReader(2), Byte())
    End Sub

    ''' <summary>
    ''' The ID stays Nothing, so the next Save inserts this object.
    ''' </summary>
    Public Sub New(strFileName As String, abytFileData As Byte())
        FileName = strFileName
        FileData = abytFileData
    End Sub

    Private Sub OnPropertyChanged(strPropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))
    End Sub

    ''' <summary>
    ''' Builds one new object per row. The reader is closed in Finally even when a row fails to
    ''' convert.
    ''' </summary>
    Public Shared Function Load(scConnection As SqlConnection) As BindingList(Of LoyaltyAppFile)
        Dim blList As New BindingList(Of LoyaltyAppFile)

        Dim strSQL As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles]"

        Using cmdCommand As New SqlCommand(strSQL, scConnection)
            Using drReader As SqlDataReader = cmdCommand.ExecuteReader()
                Try
                    While drReader.Read()
                        blList.Add(New LoyaltyAppFile(drReader))
                    End While
                Finally
                    drReader.Close()
                End Try
            End Using
        End Using

        Return blList
    End Function

    ''' <summary>
    ''' When several rows share a file name, only the first one read is kept. The SELECT has no
    ''' ORDER BY, so which row comes first is up to the server. Keys use the default comparer, which
    ''' is case-sensitive.
    ''' </summary>
    Public Shared Function LoadDictionary(scConnection As SqlConnection) As Dictionary(Of String, LoyaltyAppFile)
        Dim dicList As New Dictionary(Of String, LoyaltyAppFile)

        Dim strSQL As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles]"

        Using cmdCommand As New SqlCommand(strSQL, scConnection)
            Using drReader As SqlDataReader = cmdCommand.ExecuteReader()
                Try
                    While drReader.Read()
                        If Not dicList.ContainsKey(CStr(drReader(1))) Then
                            dicList.Add(CStr(drReader(1)), New LoyaltyAppFile(drReader))
                        End If
                    End While
                Finally
                    drReader.Close()
                End Try
            End Using
        End Using

        Return dicList
    End Function

    ''' <summary>
    ''' The connection must already be open for BeginTransaction. blList is treated as the complete
    ''' set, so any stored row missing from it is deleted.
    ''' </summary>
    Public Shared Sub Save(scConnection As SqlConnection, blList As BindingList(Of LoyaltyAppFile))
        Dim lstExisting As New List(Of Guid)
        Dim lstInserted As New List(Of LoyaltyAppFile)

        Try
        Using tTransaction As SqlTransaction = scConnection.BeginTransaction
            Dim strSQL As String

            ' UPDLOCK holds update locks on the rows read until the transaction ends, so another
            ' save cannot change those rows between this read and the writes below.
            strSQL = "SELECT [PosLoyaltyAppFileID] FROM [PosLoyaltyAppFiles] WITH (ROWLOCK, UPDLOCK)"

            Using cmdSelect As New SqlCommand(strSQL, scConnection, tTransaction)
                Using drReader As SqlDataReader = cmdSelect.ExecuteReader()
                    Try
                        While drReader.Read()
                            lstExisting.Add(CType(drReader(0), Guid))
                        End While
                    Finally
                        drReader.Close()
                    End Try
                End Using
            End Using

            strSQL = "INSERT INTO [PosLoyaltyAppFiles] ([PosLoyaltyAppFileID], [FileName], [FileData]) VALUES (@PosLoyaltyAppFileID, @FileName, @FileData)"

            Using cmdInsert As New SqlCommand(strSQL, scConnection, tTransaction)
                cmdInsert.Parameters.Add("@PosLoyaltyAppFileID", SqlDbType.UniqueIdentifier)
                cmdInsert.Parameters.Add("@FileName", SqlDbType.NVarChar)
                cmdInsert.Parameters.Add("@FileData", SqlDbType.VarBinary)

                strSQL = "UPDATE [PosLoyaltyAppFiles] WITH (ROWLOCK, UPDLOCK) SET [FileName] = @FileName, [FileData] = @FileData WHERE [PosLoyaltyAppFileID] = @PosLoyaltyAppFileID"

                Using cmdUpdate As New SqlCommand(strSQL, scConnection, tTransaction)
                    cmdUpdate.Parameters.Add("@PosLoyaltyAppFileID", SqlDbType.UniqueIdentifier)
                    cmdUpdate.Parameters.Add("@FileName", SqlDbType.NVarChar)
                    cmdUpdate.Parameters.Add("@FileData", SqlDbType.VarBinary)

                    strSQL = "DELETE FROM [PosLoyaltyAppFiles] WITH (ROWLOCK, UPDLOCK) WHERE [PosLoyaltyAppFileID] = @PosLoyaltyAppFileID"

                    Using cmdDelete As New SqlCommand(strSQL, scConnection, tTransaction)
                        cmdDelete.Parameters.Add("@PosLoyaltyAppFileID", SqlDbType.UniqueIdentifier)

                        For Each oObject As LoyaltyAppFile In blList
                            ' A missing ID means insert: a new Guid is assigned first and the
                            ' object is remembered so the Catch can undo the assignment.
                            If oObject.m_gPosLoyaltyAppFileID Is Nothing Then
                                oObject.m_gPosLoyaltyAppFileID = Guid.NewGuid()
                                lstInserted.Add(oObject)

                                cmdInsert.Parameters(0).Value = oObject.m_gPosLoyaltyAppFileID
                                cmdInsert.Parameters(1).Value = oObject.FileName
                                cmdInsert.Parameters(2).Value = oObject.FileData
                                cmdInsert.ExecuteNonQuery()

                                ' Raised after the insert succeeds so bound views show the new ID.
                                oObject.OnPropertyChanged("PosLoyaltyAppFileID")
                            Else
                                cmdUpdate.Parameters(0).Value = oObject.m_gPosLoyaltyAppFileID
                                cmdUpdate.Parameters(1).Value = oObject.FileName
                                cmdUpdate.Parameters(2).Value = oObject.FileData
                                cmdUpdate.ExecuteNonQuery()

                                ' Whatever stays in lstExisting after this loop has no matching
                                ' object and is deleted below. An object whose ID is no longer in
                                ' the table updates zero rows and is not inserted again.
                                If lstExisting.Contains(oObject.m_gPosLoyaltyAppFileID.Value) Then
                                    lstExisting.Remove(oObject.m_gPosLoyaltyAppFileID.Value)
                                End If
                            End If
                        Next

                        For Each gPosLoyaltyAppFileID As Guid In lstExisting
                            cmdDelete.Parameters(0).Value = gPosLoyaltyAppFileID
                            cmdDelete.ExecuteNonQuery()
                        Next
                    End Using
                End Using
            End Using

            ' Until Commit runs, an exception leaves the Using block, and disposing an uncommitted
            ' SqlTransaction rolls back every insert, update and delete.
            tTransaction.Commit()
        End Using
        Catch
            ' The rolled-back inserts no longer exist, so their IDs go back to Nothing and a retry
            ' inserts them again under fresh Guids. Throw rethrows the original exception.
            For Each oInserted As LoyaltyAppFile In lstInserted
                oInserted.m_gPosLoyaltyAppFileID = Nothing
                oInserted.OnPropertyChanged("PosLoyaltyAppFileID")
            Next
            Throw
        End Try
    End Sub
End Class
