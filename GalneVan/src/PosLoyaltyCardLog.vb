''' <summary>
''' One row of PosLoyaltyCardLogs. Records are insert-only: all properties are read-only, and Save
''' writes a record only while it is marked new, with no UPDATE path. Only the public constructor
''' marks a record new. Rows built by the private reader constructor stay unmarked, so they are
''' never written back. Calling Save on a record that is not new does nothing.
''' </summary>
Public Class PosLoyaltyCardLog

#Region "Fields"

    ' Tracks whether the record is new
    Private m_blnIsNew As Boolean

#End Region

#Region "Properties"

    ' The system generated ID for the record
    Private _CardLogID As Guid
    Public ReadOnly Property CardLogID() As Guid
        Get
            Return _CardLogID
        End Get
    End Property

    ' The ID of the card associated with the log
    Private _CardID As Guid
    Public ReadOnly Property CardID() As Guid
        Get
            Return _CardID
        End Get
    End Property

    ' The time the record was created
    Private _CardLogTimestamp As Date
    Public ReadOnly Property CardLogTimestamp() As Date
        Get
            Return _CardLogTimestamp
        End Get
    End Property

    ' The sale associated with the log
    Private _SaleID As Long?
    Public ReadOnly Property SaleID() As Long?
        Get
            Return _SaleID
        End Get
    End Property

    ' The dollar amount earned (or -1 for manual removal) during the transaction
    Private _CardLogDollarsEarned As Decimal?
    Public ReadOnly Property CardLogDollarsEarned() As Decimal?
        Get
            Return _CardLogDollarsEarned
        End Get
    End Property

    ' The points earned (or -1 for manual removal) during the transaction
    Private _CardLogPointsEarned As Long?
    Public ReadOnly Property CardLogPointsEarned() As Long?
        Get
            Return _CardLogPointsEarned
        End Get
    End Property

    ' The dollar amount redeemed (or -1 for manual removal) during the transaction
    Private _CardLogDollarsRedeemed As Decimal?
    Public ReadOnly Property CardLogDollarsRedeemed() As Decimal?
        Get
            Return _CardLogDollarsRedeemed
        End Get
    End Property

    ' The points redeemed (or -1 for manual removal) during the transaction
    Private _CardLogPointsRedeemed As Long?
    Public ReadOnly Property CardLogPointsRedeemed() As Long?
        Get
            Return _CardLogPointsRedeemed
        End Get
    End Property

#End Region

#Region "Constructor"

    ' Creates a new loyalty card log
    Public Sub New(ByVal gCardID As Guid, ByVal lngSaleID As Long?, ByVal decCardLogDollarsEarned As Decimal?, ByVal lngCardLogPointsEarned As Long?, ByVal decCardLogDollarsRedeemed As Decimal?, ByVal lngCardLogPointsRedeemed As Long?)

        ' Create a new GUID for the card log
        _CardLogID = Guid.NewGuid

        ' Set the remaining properties based on values provided
        _CardID = gCardID
        ' Local time, taken when the object is built rather than when Save runs, so a log saved
        ' later keeps its creation time. The Load queries sort on this value, and rows with equal
        ' timestamps come back in no fixed order.
        _CardLogTimestamp = Date.Now
        ' Any of these five may be Nothing. SetParams writes each Nothing as a database NULL.
        _SaleID = lngSaleID
        _CardLogDollarsEarned = decCardLogDollarsEarned
        _CardLogPointsEarned = lngCardLogPointsEarned
        _CardLogDollarsRedeemed = decCardLogDollarsRedeemed
        _CardLogPointsRedeemed = lngCardLogPointsRedeemed

        ' This is a new record
        m_blnIsNew = True

    End Sub

    ' Loads an existing loyalty card log from the database
    Private Sub New(ByVal drReader As SqlClient.SqlDataReader, ByVal oOrds As Ordinals)

        ' Set this instance's properties based on the specified field values
        _CardLogID = drReader.Item(oOrds.CardLogID)
        ' The ID, card and timestamp columns are converted directly from the reader value, so a
        ' NULL in any of them would fail the conversion. The five nullable columns go through
        ' ItemNull instead.
        _CardID = drReader.Item(oOrds.CardID)
        _CardLogTimestamp = drReader.Item(oOrds.CardLogTimestamp)
        _SaleID = ItemNull(Of Long)(drReader, oOrds.SaleID)
        _CardLogDollarsEarned = ItemNull(Of Decimal)(drReader, oOrds.CardLogDollarsEarned)
        _CardLogPointsEarned = ItemNull(Of Long)(drReader, oOrds.CardLogPointsEarned)
        _CardLogDollarsRedeemed = ItemNull(Of Decimal)(drReader, oOrds.CardLogDollarsRedeemed)
        _CardLogPointsRedeemed = ItemNull(Of Long)(drReader, oOrds.CardLogPointsRedeemed)

    End Sub

#End Region

#Region "Methods"

    ' Sets the parameter values for the specified command using the specified ordinals
    Private Sub SetParams(ByVal scCommand As SqlClient.SqlCommand, ByVal oOrds As Ordinals)

        ' Set the parameter values
        scCommand.Parameters(oOrds.CardLogID).Value = CardLogID
        scCommand.Parameters(oOrds.CardID).Value = CardID
        scCommand.Parameters(oOrds.CardLogTimestamp).Value = CardLogTimestamp
        ' SqlClient treats a parameter whose Value is Nothing as not supplied, and the command
        ' fails, so missing values must be sent as DBNull.Value. Because the If operands have
        ' mixed types, the result is Object, and a present value is boxed as its plain Long or
        ' Decimal.
        scCommand.Parameters(oOrds.SaleID).Value = If(SaleID.HasValue, SaleID, DBNull.Value)
        scCommand.Parameters(oOrds.CardLogDollarsEarned).Value = If(CardLogDollarsEarned.HasValue, CardLogDollarsEarned, DBNull.Value)
        scCommand.Parameters(oOrds.CardLogPointsEarned).Value = If(CardLogPointsEarned.HasValue, CardLogPointsEarned, DBNull.Value)
        scCommand.Parameters(oOrds.CardLogDollarsRedeemed).Value = If(CardLogDollarsRedeemed.HasValue, CardLogDollarsRedeemed, DBNull.Value)
        scCommand.Parameters(oOrds.CardLogPointsRedeemed).Value = If(CardLogPointsRedeemed.HasValue, CardLogPointsRedeemed, DBNull.Value)

    End Sub

#Region "Loading"

    ' Returns all loyalty card logs
    Public Shared Function Load(ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As List(Of PosLoyaltyCardLog)

        ' Create a new list for the records
        Dim lstRecords As New List(Of PosLoyaltyCardLog)

        ' Define the command text
        Dim strSql As String = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed]" & vbCrLf &
                               "FROM [PosLoyaltyCardLogs]" & vbCrLf &
                               "ORDER BY [CardLogTimestamp] ASC"

        ' Create a command to the database
        Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)

            ' Execute the query
            Using drResult As SqlClient.SqlDataReader = scCommand.ExecuteReader

                ' Ordinals are resolved once per result set, before the first row, and reused for
                ' every row. With no rows the loop never runs, and an empty list is returned,
                ' never Nothing.
                Try

                    ' Get the column ordinals
                    Dim oOrds As New Ordinals(drResult)

                    ' Read each value
                    While drResult.Read

                        ' Add new card log to the collection
                        lstRecords.Add(New PosLoyaltyCardLog(drResult, oOrds))

                    End While

                Finally

                    ' Close the reader
                    drResult.Close()

                End Try

            End Using

        End Using

        ' Return the result
        Return lstRecords

    End Function

    ' Returns the card logs associated with the specified sale
    Public Shared Function LoadBySaleID(ByVal lngSaleID As Long, ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As List(Of PosLoyaltyCardLog)

        ' Create a new list for the records
        Dim lstRecords As New List(Of PosLoyaltyCardLog)

        ' Define the command text
        Dim strSql As String = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed]" & vbCrLf &
                               "FROM [PosLoyaltyCardLogs]" & vbCrLf &
                               "WHERE [SaleID] = @SaleID" & vbCrLf &
                               "ORDER BY [CardLogTimestamp] ASC"

        ' Create a command to the database
        Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)

            ' Add parameters
            scCommand.Parameters.Add("@SaleID", SqlDbType.BigInt).Value = lngSaleID

            ' Execute the query
            Using drResult As SqlClient.SqlDataReader = scCommand.ExecuteReader

                ' Only rows with this exact SaleID match. Logs saved with a NULL SaleID never
                ' satisfy the equality test, so they are never returned here.
                Try

                    ' Get the column ordinals
                    Dim oOrds As New Ordinals(drResult)

                    ' Read each value
                    While drResult.Read

                        ' Add new card log to the collection
                        lstRecords.Add(New PosLoyaltyCardLog(drResult, oOrds))

                    End While

                Finally

                    ' Close the reader
                    drResult.Close()

                End Try

            End Using

        End Using

        ' Return the result
        Return lstRecords

    End Function

    ' Returns the card logs associated with the specified card
    Public Shared Function LoadByCardID(ByVal gCardID As Guid, ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As List(Of PosLoyaltyCardLog)

        ' Create a new list for the records
        Dim lstRecords As New List(Of PosLoyaltyCardLog)

        ' Define the command text
        Dim strSql As String = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed]" & vbCrLf &
                               "FROM [PosLoyaltyCardLogs]" & vbCrLf &
                               "WHERE [CardID] = @CardID" & vbCrLf &
                               "ORDER BY [CardLogTimestamp] ASC"

        ' Create a command to the database
        Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)

            ' Add parameters
            scCommand.Parameters.Add("@CardID", SqlDbType.UniqueIdentifier).Value = gCardID

            ' Execute the query
            Using drResult As SqlClient.SqlDataReader = scCommand.ExecuteReader

                ' Returns the card's whole history in timestamp order. The list is empty for a
                ' card with no logs.
                Try

                    ' Get the column ordinals
                    Dim oOrds As New Ordinals(drResult)

                    ' Read each value
                    While drResult.Read

                        ' Add new card log to the collection
                        lstRecords.Add(New PosLoyaltyCardLog(drResult, oOrds))

                    End While

                Finally

                    ' Close the reader
                    drResult.Close()

                End Try

            End Using

        End Using

        ' Return the result
        Return lstRecords

    End Function

#End Region

#Region "Saving"

    ' Persists the loyalty card log to the database
    Public Sub Save(ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing)

        ' Check whether the record is new
        If m_blnIsNew Then

            ' Create an insert command
            Using scCommand As SqlClient.SqlCommand = CreateInsert(scConnection, stTransaction)

                ' Set the command parameter values
                SetParams(scCommand, New Ordinals(scCommand))

                ' Execute the insert
                scCommand.ExecuteNonQuery()

            End Using

            ' No longer new
            m_blnIsNew = False

        End If

    End Sub

    ' Persists the loyalty card logs to the database
    Public Shared Sub Save(ByVal lstRecords As List(Of PosLoyaltyCardLog), ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing)

        ' Create a new list of records for saving
        Dim lstSave As New LinkedList(Of PosLoyaltyCardLog)

        ' Check each record
        For Each pclcRecord As PosLoyaltyCardLog In lstRecords

            ' Check if the record is new
            If pclcRecord.m_blnIsNew Then

                ' Add it to the list of records to save
                lstSave.AddLast(pclcRecord)

            End If

        Next

        ' Check if there are any records to save
        If lstSave.Count > 0 Then

            ' Create an insert command
            Using scCommand As SqlClient.SqlCommand = CreateInsert(scConnection, stTransaction)

                ' Get the parameter ordinals
                Dim oOrds As New Ordinals(scCommand)

                ' Save each record
                While lstSave.Count > 0

                    ' Set the command parameter values
                    lstSave.First.Value.SetParams(scCommand, oOrds)

                    ' Execute the insert
                    scCommand.ExecuteNonQuery()

                    ' No longer new
                    lstSave.First.Value.m_blnIsNew = False

                    ' Move to the next node
                    lstSave.RemoveFirst()

                End While

            End Using

        End If

    End Sub

    ' Returns a command to insert a loyalty card log
    Private Shared Function CreateInsert(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand

        ' Define the command insert text
        Dim strSql As String = "INSERT INTO [PosLoyaltyCardLogs] ([CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed])" & vbCrLf &
                               "VALUES (@CardLogID, @CardID, @CardLogTimestamp, @SaleID, @CardLogDollarsEarned, @CardLogPointsEarned, @CardLogDollarsRedeemed, @CardLogPointsRedeemed)"

        ' Create the insert command
        Dim scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)

        ' Add the parameters
        scCommand.Parameters.Add("@CardLogID", SqlDbType.UniqueIdentifier)
        ' The shared Save reuses this one command for every new record. Parameters are declared
        ' once here, and only their values are overwritten per row. SetParams finds them through
        ' the indexes in Ordinals, not by their position in this list. In the shared Save, each
        ' record's new flag is cleared right after its own insert. If one insert throws, the
        ' earlier records stay marked saved, while the failing one and the rest stay new. An
        ' instance listed twice is queued twice, because all flags are checked before the first
        ' insert.
        scCommand.Parameters.Add("@CardID", SqlDbType.UniqueIdentifier)
        ' DateTime2 keeps the full 100-nanosecond precision of a .NET Date. The older DateTime
        ' type would round the value to steps of about 3.33 milliseconds.
        scCommand.Parameters.Add("@CardLogTimestamp", SqlDbType.DateTime2)
        scCommand.Parameters.Add("@SaleID", SqlDbType.BigInt)
        scCommand.Parameters.Add("@CardLogDollarsEarned", SqlDbType.Decimal)
        scCommand.Parameters.Add("@CardLogPointsEarned", SqlDbType.BigInt)
        scCommand.Parameters.Add("@CardLogDollarsRedeemed", SqlDbType.Decimal)
        scCommand.Parameters.Add("@CardLogPointsRedeemed", SqlDbType.BigInt)

        ' Return the insert command
        Return scCommand

    End Function

#End Region

#End Region

#Region "Nested Classes"

    ' Stores common ordinals for various commands
    Private Class Ordinals

#Region "Fields"

        ''' <summary>
        ''' Each field holds either a reader column ordinal or a parameter index, depending on which
        ''' constructor built the instance. Loading uses only the reader form and saving uses only
        ''' the command form, so an instance built from a reader must not be passed to SetParams.
        ''' </summary>
        Public ReadOnly CardLogID, CardID, CardLogTimestamp,
                        SaleID, CardLogDollarsEarned, CardLogPointsEarned, CardLogDollarsRedeemed, CardLogPointsRedeemed As Integer

#End Region

#Region "Constructors"

        ' Gets ordinals from a reader
        Public Sub New(ByVal drReader As SqlClient.SqlDataReader)

            ' Get ordinals for the specified fields
            CardLogID = drReader.GetOrdinal("CardLogID")
            ' GetOrdinal finds columns by name, so the SELECT column order can change freely. A
            ' renamed or dropped column throws here, before any row is read.
            CardID = drReader.GetOrdinal("CardID")
            CardLogTimestamp = drReader.GetOrdinal("CardLogTimestamp")
            SaleID = drReader.GetOrdinal("SaleID")
            CardLogDollarsEarned = drReader.GetOrdinal("CardLogDollarsEarned")
            CardLogPointsEarned = drReader.GetOrdinal("CardLogPointsEarned")
            CardLogDollarsRedeemed = drReader.GetOrdinal("CardLogDollarsRedeemed")
            CardLogPointsRedeemed = drReader.GetOrdinal("CardLogPointsRedeemed")

        End Sub

        ' Gets ordinals from the command parameters
        Public Sub New(ByVal scCommand As SqlClient.SqlCommand)

            ' Get ordinals for the specified parameters
            CardLogID = scCommand.Parameters.IndexOf("@CardLogID")
            ' IndexOf returns -1 for a name missing from the collection, and SetParams then fails
            ' on Parameters(-1). These names must match CreateInsert exactly, including the @
            ' prefix.
            CardID = scCommand.Parameters.IndexOf("@CardID")
            CardLogTimestamp = scCommand.Parameters.IndexOf("@CardLogTimestamp")
            SaleID = scCommand.Parameters.IndexOf("@SaleID")
            CardLogDollarsEarned = scCommand.Parameters.IndexOf("@CardLogDollarsEarned")
            CardLogPointsEarned = scCommand.Parameters.IndexOf("@CardLogPointsEarned")
            CardLogDollarsRedeemed = scCommand.Parameters.IndexOf("@CardLogDollarsRedeemed")
            CardLogPointsRedeemed = scCommand.Parameters.IndexOf("@CardLogPointsRedeemed")

        End Sub

#End Region

    End Class

#End Region

End Class
