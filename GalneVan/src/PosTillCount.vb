' Maps one row of the PosTillCounts table to an object that raises change notifications and tracks
' whether it is new or edited. The shared loaders run a SELECT and build one instance per row
' through the reader constructor. Save chooses an INSERT for a new object or an UPDATE for an
' edited one, and Delete removes an existing row. Each write builds its command with a Create
' function and fills it with the matching SetParams routine. Those routines address parameters by
' position, so each pair must list them in the same order. The caller supplies and owns the
' connection and the optional transaction.
Imports System.ComponentModel
Imports System.Data.SqlClient

Public Class PosTillCount
    Implements INotifyPropertyChanged

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    'Variables that link to database fields
    Private m_intTillCountID As Integer
    ''' <summary>
    ''' Held as Long and sent as BigInt by the insert and update commands.
    ''' </summary>
    Private m_lngfldSalesShiftID As Long
    Private m_intDenominationID As Integer
    Private m_intCount As Integer
    Private m_decValue As Decimal
    ''' <summary>
    ''' Stored as given; nothing in this class computes it from Count and Value.
    ''' </summary>
    Private m_decTotalValue As Decimal

    'Internal variables
    Private m_blnIsNew As Boolean
    ''' <summary>
    ''' Set by any setter that actually changes a value and cleared by Save, which skips the
    ''' database entirely while it is False on a saved object.
    ''' </summary>
    Private m_blnIsDirty As Boolean

    Public Property TillCountID As Integer
        Get
            Return m_intTillCountID
        End Get
        Set(ByVal value As Integer)
            ' Comparing first means assigning the current value again raises no event and leaves
            ' the dirty flag untouched; every setter below follows the same rule.
            If Not Equals(m_intTillCountID, value) Then
                m_intTillCountID = value
                m_blnIsDirty = True
                RaisePropertyChanged("TillCountID")
            End If
        End Set
    End Property
    Public Property fldSalesShiftID As Long
        Get
            Return m_lngfldSalesShiftID
        End Get
        Set(ByVal value As Long)
            If Not Equals(m_lngfldSalesShiftID, value) Then
                m_lngfldSalesShiftID = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldSalesShiftID")
            End If
        End Set
    End Property
    Public Property DenominationID As Integer
        Get
            Return m_intDenominationID
        End Get
        Set(ByVal value As Integer)
            If Not Equals(m_intDenominationID, value) Then
                m_intDenominationID = value
                m_blnIsDirty = True
                RaisePropertyChanged("DenominationID")
            End If
        End Set
    End Property
    Public Property Count As Integer
        Get
            Return m_intCount
        End Get
        Set(ByVal value As Integer)
            If Not Equals(m_intCount, value) Then
                m_intCount = value
                m_blnIsDirty = True
                RaisePropertyChanged("Count")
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
    Public Property TotalValue As Decimal
        Get
            Return m_decTotalValue
        End Get
        Set(ByVal value As Decimal)
            If Not Equals(m_decTotalValue, value) Then
                m_decTotalValue = value
                m_blnIsDirty = True
                RaisePropertyChanged("TotalValue")
            End If
        End Set
    End Property

    Public Sub New()
        m_blnIsNew = True
    End Sub

    ''' <summary>
    ''' Reads columns by ordinal, so the reader must return TillCountID, fldSalesShiftID,
    ''' DenominationID, Count, Value and TotalValue in that order, as both loaders select them.
    ''' Fields are set directly rather than through the setters, so no events fire and the object
    ''' starts neither new nor dirty.
    ''' </summary>
    Public Sub New(ByVal drReader As SqlDataReader)
        m_intTillCountID = CInt(drReader(0))
        m_lngfldSalesShiftID = CLng(drReader(1))
        m_intDenominationID = CInt(drReader(2))
        m_intCount = CInt(drReader(3))
        m_decValue = CDec(drReader(4))
        m_decTotalValue = CDec(drReader(5))
    End Sub

    Private Sub RaisePropertyChanged(ByVal strPropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))
    End Sub

    ''' <summary>
    ''' Positions follow CreateInsert's Add order: shift, denomination, count, value, total.
    ''' TillCountID is left out because the database generates it and the OUTPUT clause returns it.
    ''' </summary>
    Private Sub SetParamsInsert(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_lngfldSalesShiftID
        scCommand.Parameters(1).Value = m_intDenominationID
        scCommand.Parameters(2).Value = m_intCount
        scCommand.Parameters(3).Value = m_decValue
        scCommand.Parameters(4).Value = m_decTotalValue
    End Sub

    ''' <summary>
    ''' Same positions as the insert, with TillCountID sixth for the UPDATE's WHERE clause.
    ''' </summary>
    Private Sub SetParamsUpdate(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_lngfldSalesShiftID
        scCommand.Parameters(1).Value = m_intDenominationID
        scCommand.Parameters(2).Value = m_intCount
        scCommand.Parameters(3).Value = m_decValue
        scCommand.Parameters(4).Value = m_decTotalValue
        scCommand.Parameters(5).Value = m_intTillCountID
    End Sub

    Private Sub SetParamsDelete(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_intTillCountID
    End Sub

#Region "Table-Level Queries"
    ''' <summary>
    ''' Returns every till count row in no set order, or an empty list for an empty table. A caller
    ''' with an open local transaction on the connection must pass it, since SqlCommand will not
    ''' execute on that connection without it.
    ''' </summary>
    Public Shared Function LoadAll(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As List(Of PosTillCount)
        Dim lstTillCounts As New List(Of PosTillCount)

        Dim strSQL As String = _
"SELECT [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue]
FROM [PosTillCounts]"

        Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
            Using drReader = scCommand.ExecuteReader()
                Try
                    Do While drReader.Read()
                        lstTillCounts.Add(New PosTillCount(drReader))
                    Loop
                Finally
                    drReader.Close()
                End Try
            End Using
        End Using
        Return lstTillCounts

    End Function

    ''' <summary>
    ''' Returns only the rows whose fldSalesShiftID matches; a shift with no counts gives an empty
    ''' list.
    ''' </summary>
    Public Shared Function LoadByShiftID(ByVal lngShiftID As Long, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As List(Of PosTillCount)
        Dim lstTillCounts As New List(Of PosTillCount)

        Dim strSQL As String = _
"SELECT [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue]
FROM [PosTillCounts]
WHERE [fldSalesShiftID] = @ShiftID"


        Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

            scCommand.Parameters.Add("@ShiftID", SqlDbType.Int).Value = lngShiftID


            Using drReader = scCommand.ExecuteReader()
                Try
                    Do While drReader.Read()
                        lstTillCounts.Add(New PosTillCount(drReader))
                    Loop
                Finally
                    drReader.Close()
                End Try
            End Using
        End Using
        Return lstTillCounts

    End Function

#End Region

#Region "Object-Level Queries"
    ''' <summary>
    ''' Does nothing when the object is saved and unchanged. For a new object, ExecuteScalar reads
    ''' the single TillCountID value that the INSERT's OUTPUT clause returns.
    ''' </summary>
    Public Sub Save(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)
        If m_blnIsNew Then
            Using scCommand As SqlCommand = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scCommand)
                ' The property setter raises a TillCountID change event but also marks the object
                ' dirty, which is why the flags are cleared after this line. Clearing them first
                ' would leave a just-inserted row dirty, and the next Save would run a redundant
                ' UPDATE.
                TillCountID = CInt(scCommand.ExecuteScalar)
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
    ''' Skips objects that were never saved, since they have no row yet. The flags are not changed
    ''' after the delete.
    ''' </summary>
    Public Sub Delete(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)
        If Not m_blnIsNew Then
            Using scCommand As SqlCommand = CreateDelete(scConnection, stTransaction)
                SetParamsDelete(scCommand)
                scCommand.ExecuteNonQuery()
            End Using
        End If
    End Sub
#End Region

#Region "Commands"
    ''' <summary>
    ''' Returns an unfilled command that the caller disposes. The Add order here is what
    ''' SetParamsInsert indexes into.
    ''' </summary>
    Private Shared Function CreateInsert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand

        Dim strSQL As String = _
"INSERT INTO [PosTillCounts] ([fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue])
OUTPUT INSERTED.[TillCountID]
VALUES (@fldSalesShiftID, @DenominationID, @Count, @Value, @TotalValue)"

        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
        scCommand.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@DenominationID", SqlDbType.Int)
        scCommand.Parameters.Add("@Count", SqlDbType.Int)
        scCommand.Parameters.Add("@Value", SqlDbType.Decimal)
        scCommand.Parameters.Add("@TotalValue", SqlDbType.Decimal)
        Return scCommand

    End Function

    ''' <summary>
    ''' Rewrites every column of the row keyed by TillCountID. Keep this Add order in step with
    ''' SetParamsUpdate, which fills the parameters by position.
    ''' </summary>
    Private Shared Function CreateUpdate(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand

        Dim strSQL As String = _
"UPDATE [PosTillCounts]
SET [fldSalesShiftID] = @fldSalesShiftID, [DenominationID] = @DenominationID, [Count] = @Count, [Value] = @Value, [TotalValue] = @TotalValue
WHERE [TillCountID] = @TillCountID"

        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
        scCommand.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@DenominationID", SqlDbType.Int)
        scCommand.Parameters.Add("@Count", SqlDbType.Int)
        scCommand.Parameters.Add("@Value", SqlDbType.Decimal)
        scCommand.Parameters.Add("@TotalValue", SqlDbType.Decimal)
        scCommand.Parameters.Add("@TillCountID", SqlDbType.Int)
        Return scCommand

    End Function

    ''' <summary>
    ''' Takes only the key, matching SetParamsDelete's single positional assignment.
    ''' </summary>
    Private Shared Function CreateDelete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand

        Dim strSQL As String = _
"DELETE FROM [PosTillCounts]
WHERE [TillCountID] = @TillCountID"

        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
        scCommand.Parameters.Add("@TillCountID", SqlDbType.Int)
        Return scCommand

    End Function
#End Region
End Class
