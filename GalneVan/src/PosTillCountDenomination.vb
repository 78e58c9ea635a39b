' Maps rows of the PosTillCountDenominations table to objects with change notification and
' new/edited tracking, in the same pattern as the till count rows. Here, columns and parameters
' are looked up by name rather than by position. Load reads every denomination through a private
' reader constructor, Save inserts or updates, and Delete removes by DenominationID. None of the
' commands take a transaction, so each runs on the bare connection it is given.
Imports System.ComponentModel
Imports System.Data.SqlClient

Public Class PosTillCountDenomination
    Implements INotifyPropertyChanged

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    'Variables that link to database fields
    Private m_intDenominationID As Integer
    Private m_strName As String
    Private m_decValue As Decimal
    Private m_intSortIndex As Integer

    'Internal variables
    Private m_blnIsNew As Boolean
    Private m_blnIsDirty As Boolean

    Public Property DenominationID As Integer
        Get
            Return m_intDenominationID
        End Get
        Private Set(ByVal value As Integer)
            If Not Equals(m_intDenominationID, value) Then
                m_intDenominationID = value
                m_blnIsDirty = True
                RaisePropertyChanged("DenominationID")
            End If
        End Set
    End Property
    Public Property Name As String
        Get
            Return m_strName
        End Get
        Set(ByVal value As String)
            If Not Equals(m_strName, value) Then
                m_strName = value
                m_blnIsDirty = True
                RaisePropertyChanged("Name")
            End If
        End Set
    End Property
    Public Property Value As Decimal
        Get
            Return m_decValue
        End Get
        Set(ByVal value As Decimal)
            If Not Equals(m_decValue, value) Then
                m_decValue = value
                m_blnIsDirty = True
                RaisePropertyChanged("Value")
            End If
        End Set
    End Property
    Public Property SortIndex As Integer
        Get
            Return m_intSortIndex
        End Get
        Set(ByVal value As Integer)
            If Not Equals(m_intSortIndex, value) Then
                m_intSortIndex = value
                m_blnIsDirty = True
                RaisePropertyChanged("SortIndex")
            End If
        End Set
    End Property

    Public Sub New()
        m_blnIsNew = True
    End Sub

    ''' <summary>
    ''' Private, so objects that carry database state come only from Load. Columns are fetched by
    ''' name, so their order in the SELECT does not matter, but each must be present. Fields bypass
    ''' the setters, so no events fire and the object starts neither new nor dirty.
    ''' </summary>
    Private Sub New(ByVal drReader As SqlDataReader)
        m_intDenominationID = CInt(drReader("DenominationID"))
        m_strName = CStr(drReader("Name"))
        m_decValue = CDec(drReader("Value"))
        m_intSortIndex = CInt(drReader("SortIndex"))
    End Sub

    Private Sub RaisePropertyChanged(ByVal strPropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))
    End Sub

    ''' <summary>
    ''' Parameters are set by name, so CreateInsert's Add order does not matter here. DenominationID
    ''' is omitted because the OUTPUT clause supplies it.
    ''' </summary>
    Private Sub SetParamsInsert(ByVal scCommand As SqlCommand)
        scCommand.Parameters("@Name").Value = m_strName
        scCommand.Parameters("@Value").Value = m_decValue
        scCommand.Parameters("@SortIndex").Value = m_intSortIndex
    End Sub

    Private Sub SetParamsUpdate(ByVal scCommand As SqlCommand)
        scCommand.Parameters("@DenominationID").Value = m_intDenominationID
        scCommand.Parameters("@Name").Value = m_strName
        scCommand.Parameters("@Value").Value = m_decValue
        scCommand.Parameters("@SortIndex").Value = m_intSortIndex
    End Sub

    Private Sub SetParamsDelete(ByVal scCommand As SqlCommand)
        scCommand.Parameters("@DenominationID").Value = m_intDenominationID
    End Sub

#Region "Table-Level Queries"
    ''' <summary>
    ''' Returns all denominations ascending by SortIndex, or an empty list if there are none; rows
    ''' with equal SortIndex come back in whatever order the server returns.
    ''' </summary>
    Public Shared Function Load(ByVal scConnection As SqlConnection) As List(Of PosTillCountDenomination)
        Dim lstTillCountDenominations As New List(Of PosTillCountDenomination)

        Dim strSQL As String = _
"SELECT [DenominationID], [Name], [Value], [SortIndex]
FROM [PosTillCountDenominations]
ORDER BY [SortIndex] ASC"

        Using scCommand As New SqlCommand(strSQL, scConnection)
            Using drReader = scCommand.ExecuteReader()
                Try
                    Do While drReader.Read()
                        lstTillCountDenominations.Add(New PosTillCountDenomination(drReader))
                    Loop
                Finally
                    drReader.Close()
                End Try
            End Using
        End Using
        Return lstTillCountDenominations

    End Function
#End Region

#Region "Object-Level Queries"
    ''' <summary>
    ''' Inserts when new, updates when dirty, and otherwise does nothing. The insert's result is
    ''' read with a reader; if no row comes back, DenominationID keeps its previous value.
    ''' </summary>
    Public Sub Save(ByVal scConnection As SqlConnection)
        If m_blnIsNew Then
            Using scCommand As SqlCommand = CreateInsert(scConnection)
                SetParamsInsert(scCommand)
                Using drReader As SqlDataReader = scCommand.ExecuteReader
                    Try
                        If drReader.Read Then
                            ' This goes through the private setter, which marks the object dirty
                            ' and raises a change event. The flags are reset after the reader
                            ' block, so the saved object ends neither new nor dirty.
                            DenominationID = CInt(drReader(0))
                        End If
                    Finally
                        drReader.Close()
                    End Try
                End Using
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using

        ElseIf m_blnIsDirty Then
            Using scCommand As SqlCommand = CreateUpdate(scConnection)
                SetParamsUpdate(scCommand)
                scCommand.ExecuteNonQuery()
                ' Only the dirty flag needs resetting, because an object in this branch is already
                ' not new.
                m_blnIsDirty = False
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Runs the DELETE without checking whether the object was ever saved, keyed on the current
    ''' DenominationID. The flags are not changed afterwards.
    ''' </summary>
    Public Sub Delete(ByVal scConnection As SqlConnection)
        Using scCommand As SqlCommand = CreateDelete(scConnection)
            SetParamsDelete(scCommand)
            scCommand.ExecuteNonQuery()
        End Using
    End Sub
#End Region

#Region "Commands"
    ''' <summary>
    ''' The NVarChar parameter is added without a size, so the provider infers it from each Name
    ''' value it is given.
    ''' </summary>
    Private Shared Function CreateInsert(ByVal scConnection As SqlConnection) As SqlCommand

        Dim strSQL As String = _
"INSERT INTO [PosTillCountDenominations] ([Name], [Value], [SortIndex])
OUTPUT INSERTED.[DenominationID]
VALUES (@Name, @Value, @SortIndex)"

        Dim scCommand As New SqlCommand(strSQL, scConnection)
        scCommand.Parameters.Add("@Name", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@Value", SqlDbType.Decimal)
        scCommand.Parameters.Add("@SortIndex", SqlDbType.Int)
        Return scCommand

    End Function

    ''' <summary>
    ''' Rewrites Name, Value and SortIndex for the row keyed by DenominationID; the key itself is
    ''' never changed by an update.
    ''' </summary>
    Private Shared Function CreateUpdate(ByVal scConnection As SqlConnection) As SqlCommand

        Dim strSQL As String = _
"UPDATE [PosTillCountDenominations]
SET [Name] = @Name, [Value] = @Value, [SortIndex] = @SortIndex
WHERE [DenominationID] = @DenominationID"

        Dim scCommand As New SqlCommand(strSQL, scConnection)
        scCommand.Parameters.Add("@DenominationID", SqlDbType.Int)
        scCommand.Parameters.Add("@Name", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@Value", SqlDbType.Decimal)
        scCommand.Parameters.Add("@SortIndex", SqlDbType.Int)
        Return scCommand

    End Function

    ''' <summary>
    ''' Builds a single-parameter command that SetParamsDelete fills by name.
    ''' </summary>
    Private Shared Function CreateDelete(ByVal scConnection As SqlConnection) As SqlCommand

        Dim strSQL As String = _
"DELETE FROM [PosTillCountDenominations]
WHERE [DenominationID] = @DenominationID"

        Dim scCommand As New SqlCommand(strSQL, scConnection)
        scCommand.Parameters.Add("@DenominationID", SqlDbType.Int)
        Return scCommand

    End Function
#End Region
End Class
