' Represents a stored-value gift card and carries out its lifecycle: registering or reusing a card
' code, activating it with a fixed or supplied value, deducting, topping up and changing the
' expiry. Each public operation checks Config.PosGiftCardSource and routes either to a Local
' method that works on the SQL Server database through g_strConnectionString, or to a Remote
' method that calls the head office SOAP service. Local balance changes run inside a
' RepeatableRead transaction. Each one writes a GiftCardLog row through RecordLog in that same
' transaction. Remote calls return the card's full state, which LoadFromRemoteGiftCard copies into
' the instance fields, while the service client, head office site and authentication timestamp are
' cached in shared fields for the life of the process.
Imports System.Data.SqlClient

Public Class GiftCard

    ''' <summary>
    ''' Database identity of the card; zero for a card built by CreateTemporaryGiftCardContainer,
    ''' which never touches storage.
    ''' </summary>
    Private m_intGiftCardID As Integer
    Private m_strCode As String
    Private m_dtCreated As Date
    ''' <summary>
    ''' Left at Date's default unless activation or remote loading fills it; local loading only
    ''' tests the Activated column for NULL and never copies its value.
    ''' </summary>
    Private m_dtActivated As Date
    ''' <summary>
    ''' Stays zero on locally loaded variable cards, whose InitialValue column is NULL; the amount
    ''' becomes known only at activation.
    ''' </summary>
    Private m_decInitialValue As Decimal
    Private m_decCurrentValue As Decimal
    ''' <summary>
    ''' Locally this is true only when the Active column is set and both Activated and CurrentValue
    ''' are non-NULL, so a flagged row with missing data loads as inactive.
    ''' </summary>
    Private m_blnActive As Boolean
    ''' <summary>
    ''' True when the stored InitialValue is NULL. Locally such a card must be activated with
    ''' Activate(decAmount), while a fixed card must use the parameterless Activate.
    ''' </summary>
    Private m_blnIsVariable As Boolean
    ''' <summary>
    ''' Nothing means no expiry, and it is written to the database as NULL.
    ''' </summary>
    Private m_dExpiry As Date?

    ReadOnly Property GiftCardID() As Integer
        Get
            Return m_intGiftCardID
        End Get
    End Property

    ReadOnly Property Code() As String
        Get
            Return m_strCode
        End Get
    End Property

    ReadOnly Property Created() As Date
        Get
            Return m_dtCreated
        End Get
    End Property

    ReadOnly Property Activated() As Date
        Get
            Return m_dtActivated
        End Get
    End Property

    ReadOnly Property InitialValue() As Decimal
        Get
            Return m_decInitialValue
        End Get
    End Property

    ReadOnly Property CurrentValue() As Decimal
        Get
            Return m_decCurrentValue
        End Get
    End Property

    ReadOnly Property Active() As Boolean
        Get
            Return m_blnActive
        End Get
    End Property

    ReadOnly Property IsVariable As Boolean
        Get
            Return m_blnIsVariable
        End Get
    End Property

    ReadOnly Property Expiry As Date?
        Get
            Return m_dExpiry
        End Get
    End Property

    ''' <summary>
    ''' Loads by numeric ID from whichever source is configured. The local path throws when no row
    ''' matches, while LoadCode returns Nothing locally, so callers must handle the two outcomes
    ''' differently.
    ''' </summary>
    Public Shared Function LoadGiftCardID(intGiftCardID As Integer) As GiftCard

        ' The source setting is read on every call, so the routing follows its current value for
        ' each operation.
        If Config.PosGiftCardSource = GiftCardSource.HeadOffice Then
            Return RemoteLoadGiftCardID(intGiftCardID)
        Else
            Return LocalLoadGiftCardID(intGiftCardID)
        End If

    End Function

    ''' <summary>
    ''' Loads data from the gift card, however does not lock the record
    ''' </summary>
    Public Shared Function LoadCode(strCode As String) As GiftCard

        ' Locally an unknown code yields Nothing and a duplicated code throws; on the remote path,
        ' faults are turned into ApplicationException by HandleFaultException.
        If Config.PosGiftCardSource = GiftCardSource.HeadOffice Then
            Return RemoteLoadCode(strCode)
        Else
            Return LocalLoadCode(strCode)
        End If

    End Function

    ''' <summary>
    ''' Repurposes a gift card (code) to a new card to be sold to the customer.
    ''' </summary>
    Public Shared Function CreateGiftCard(strCode As String, decAmount As Decimal, dExpiry As Date?) As GiftCard

        ' The card is created or reused in an inactive state; locally a separate Activate call is
        ' needed before any value can be deducted or added.
        If GalneVan.Config.PosGiftCardSource = GiftCardSource.HeadOffice Then
            Return RemoteCreateGiftCard(strCode, decAmount, dExpiry)
        Else
            Return LocalCreateGiftCard(strCode, decAmount, dExpiry)
        End If

    End Function

    ''' <summary>
    ''' Builds a fixed-value card purely in memory without reading or writing any store, so it has
    ''' no GiftCardID and is not persisted; CreateGiftCard is the path that stores a card.
    ''' </summary>
    Public Shared Function CreateTemporaryGiftCardContainer(strCode As String, decAmount As Decimal, dExpiry As Date?) As GiftCard
        Return New GiftCard With {
            .m_strCode = strCode,
            .m_dtCreated = Date.Now,
            .m_blnActive = False,
            .m_blnIsVariable = False,
            .m_decCurrentValue = decAmount,
            .m_decInitialValue = decAmount,
            .m_dExpiry = dExpiry
        }
    End Function

    ''' <summary>
    ''' Activates the specified (existing) gift card
    ''' </summary>
    Public Sub Activate()

        ' The local path refuses variable cards and already-active cards before contacting the
        ' database.
        If Config.PosGiftCardSource = GiftCardSource.HeadOffice Then
            RemoteActivate()
        Else
            LocalActivate()
        End If

    End Sub

    ''' <summary>
    ''' Activates the specified (existing) gift card
    ''' </summary>
    Public Sub Activate(decAmount As Decimal)

        ' Variable-value counterpart: locally the amount becomes both the initial and the current
        ' value, and fixed cards are refused.
        If Config.PosGiftCardSource = GiftCardSource.HeadOffice Then
            RemoteActivate(decAmount)
        Else
            LocalActivate(decAmount)
        End If

    End Sub

    ''' <summary>
    ''' Locally the deduction is refused when the card is inactive or the cached balance is below
    ''' decAmount, and it is rechecked against the stored balance after the update.
    ''' </summary>
    Public Sub DeductValueFromCard(decAmount As Decimal)

        If Config.PosGiftCardSource = GiftCardSource.HeadOffice Then
            RemoteDeductValueFromCard(decAmount)
        Else
            LocalDeductValueFromCard(decAmount)
        End If

    End Sub

    ''' <summary>
    ''' Locally only inactive cards are refused; decAmount is added to the stored balance as given.
    ''' </summary>
    Public Sub AddValueToCard(decAmount As Decimal)

        If Config.PosGiftCardSource = GiftCardSource.HeadOffice Then
            RemoteAddValueToCard(decAmount)
        Else
            LocalAddValueToCard(decAmount)
        End If

    End Sub

    ''' <summary>
    ''' Unlike the balance operations, the local path writes no log row and uses no transaction.
    ''' </summary>
    Public Sub SetExpiry(dExpiry As Date?)

        If Config.PosGiftCardSource = GiftCardSource.HeadOffice Then
            RemoteSetExpiry(dExpiry)
        Else
            LocalSetExpiry(dExpiry)
        End If

    End Sub


#Region ": Local loading"


    ''' <summary>
    ''' Reads one GiftCard row by primary key and maps it onto a new instance, deriving Active and
    ''' IsVariable from NULL columns rather than copying them directly.
    ''' </summary>
    Private Shared Function LocalLoadGiftCardID(intGiftCardID As Integer) As GiftCard

        Dim gcGiftCard As GiftCard
        Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)

            scConnection.Open()

            Dim strQuery As String
            ' Column order matters, because the reader below accesses fields by ordinals 0 to 7;
            ' adding or reordering columns here must be matched there.
            strQuery = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active], [Expiry] FROM [GiftCard] WHERE [GiftCardID] = @GiftCardID"
            Using SqlCommand As New SqlClient.SqlCommand(strQuery, scConnection)
                ' Every command in this class uses a five-second timeout, except those in
                ' RecordLog and GetHeadOffice, which keep the default.
                SqlCommand.CommandTimeout = 5
                SqlCommand.Parameters.Add("@GiftCardID", SqlDbType.Int).Value = intGiftCardID

                Using rdrReader As SqlDataReader = SqlCommand.ExecuteReader()

                    Try

                        ' A missing ID is an error here, whereas LocalLoadCode returns Nothing for
                        ' a missing code.
                        If rdrReader.Read = False Then
                            Throw New ApplicationException("Gift card not found.")
                        End If
                        gcGiftCard = New GiftCard
                        gcGiftCard.m_intGiftCardID = rdrReader.GetInt32(0)
                        gcGiftCard.m_strCode = rdrReader.GetString(1)
                        gcGiftCard.m_dtCreated = rdrReader.GetDateTime(2)
                        ' Example: Active = 1 with Activated NULL gives False. LocalActivate's
                        ' in-memory check would then let the card through, but its database check
                        ' on the Active column refuses it as already active.
                        gcGiftCard.m_blnActive = rdrReader.GetBoolean(6) AndAlso rdrReader.IsDBNull(3) = False AndAlso rdrReader.IsDBNull(5) = False
                        ' A NULL InitialValue marks a variable card, and m_decInitialValue is then
                        ' left at zero.
                        If rdrReader.IsDBNull(4) Then
                            gcGiftCard.m_blnIsVariable = True
                        Else
                            gcGiftCard.m_blnIsVariable = False
                            gcGiftCard.m_decInitialValue = rdrReader.GetDecimal(4)
                        End If
                        ' A NULL CurrentValue leaves the balance at zero and, by the Active rule
                        ' above, keeps the card inactive.
                        If rdrReader.IsDBNull(5) = False Then
                            gcGiftCard.m_decCurrentValue = rdrReader.GetDecimal(5)
                        End If
                        If rdrReader.IsDBNull(7) = False Then
                            gcGiftCard.m_dExpiry = rdrReader.GetDateTime(7)
                        End If

                    Finally
                        rdrReader.Close()
                    End Try

                End Using

            End Using

            scConnection.Close()

        End Using

        ' Always assigned when reached, since every path that skips the assignment throws.
        Return gcGiftCard

    End Function

    ''' <summary>
    ''' Registers a card code in one of three ways. An unknown code is inserted as a new inactive
    ''' card, an existing inactive card is reused with new values, and an existing active card is
    ''' rejected. The lookup and the write are separate commands on one connection, without a
    ''' transaction.
    ''' </summary>
    Public Shared Function LocalCreateGiftCard(strCode As String, decAmount As Decimal, dExpiry As Date?) As GiftCard

        ' This timestamp is used only by the insert branch; the reuse branch takes its own
        ' Date.Now below.
        Dim dtCreated As Date = Date.Now

        Dim gcGiftCard As GiftCard

        Using scConnection As New SqlConnection(g_strConnectionString)

            scConnection.Open()

            ' Check for existing record and inactive

            Dim strQuery As String
            Dim intGiftCardID As Integer
            Dim blnActive As Boolean
            Dim blnExists As Boolean

            ' Only the first matching row is read here; the duplicate-code check exists only in
            ' LocalLoadCode.
            strQuery = "SELECT [GiftCardID], [Active] FROM [GiftCard] WHERE [Code] = @Code;"
            Using cmdCommand As New SqlClient.SqlCommand(strQuery, scConnection)
                cmdCommand.CommandTimeout = 5
                cmdCommand.Parameters _
                    .Add("@Code", SqlDbType.VarChar) _
                    .Value = strCode
                Using rdrReader As SqlClient.SqlDataReader = cmdCommand.ExecuteReader
                    Try
                        If rdrReader.Read Then
                            blnExists = True
                            intGiftCardID = CInt(rdrReader.Item(0))
                            blnActive = CBool(rdrReader.Item(1))
                        Else
                            blnExists = False
                        End If
                    Finally
                        rdrReader.Close()
                    End Try
                End Using
            End Using

            ' Create record with given values

            If blnExists AndAlso blnActive = False Then

                ' Reloading by ID, on a second connection, fills the fields that are not
                ' overwritten below, such as Code, Activated and Active.
                gcGiftCard = LocalLoadGiftCardID(intGiftCardID)
                gcGiftCard.m_dtCreated = Date.Now
                gcGiftCard.m_decCurrentValue = decAmount
                gcGiftCard.m_decInitialValue = decAmount
                ' Set to fixed value because the UPDATE below writes a non-NULL InitialValue.
                gcGiftCard.m_blnIsVariable = False
                gcGiftCard.m_dExpiry = dExpiry

                ' Active and Activated are not touched, so the reused row keeps Active = 0 and
                ' whatever Activated time it already had.
                strQuery = "UPDATE [GiftCard] SET [Created] = @Now, [InitialValue] = @Value, [CurrentValue] = @Value, [Expiry] = @Expiry WHERE [GiftCardID] = @GiftCardID"
                Using scCommand As New SqlClient.SqlCommand(strQuery, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters _
                        .Add("@Now", SqlDbType.DateTime2) _
                        .Value = gcGiftCard.Created
                    scCommand.Parameters _
                        .Add("@Value", SqlDbType.Decimal) _
                        .Value = gcGiftCard.CurrentValue
                    scCommand.Parameters _
                        .Add("@GiftCardID", SqlDbType.Int) _
                        .Value = intGiftCardID
                    ' A Nothing expiry is sent as DBNull, so the column is cleared rather than
                    ' left unchanged.
                    scCommand.Parameters _
                        .Add("@Expiry", SqlDbType.DateTime) _
                        .Value = If(dExpiry.HasValue, dExpiry.Value, DBNull.Value)

                    scCommand.ExecuteNonQuery()
                End Using

            ElseIf blnExists = False Then
                ' Inserts with Active = 0 and Activated NULL, so the card counts as inactive until
                ' activated; SCOPE_IDENTITY returns the identity created by this same batch.
                strQuery = "INSERT INTO [GiftCard] ([Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active], [Expiry]) VALUES (@Code, @Created, NULL, @Value, @Value, 0, @Expiry); SELECT SCOPE_IDENTITY();"
                Using scCommand As New SqlClient.SqlCommand(strQuery, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters _
                        .Add("@Code", SqlDbType.VarChar) _
                        .Value = strCode
                    scCommand.Parameters _
                        .Add("@Created", SqlDbType.DateTime2) _
                        .Value = dtCreated
                    scCommand.Parameters _
                        .Add("@Value", SqlDbType.Decimal) _
                        .Value = decAmount
                    scCommand.Parameters _
                        .Add("@Expiry", SqlDbType.DateTime) _
                        .Value = If(dExpiry.HasValue, dExpiry.Value, DBNull.Value)

                    ' SCOPE_IDENTITY yields a decimal value, which CInt converts to the integer
                    ' ID.
                    intGiftCardID = CInt(scCommand.ExecuteScalar)

                End Using

                ' The object is built from the inputs instead of being reloaded, so it matches
                ' what was just inserted.
                gcGiftCard = New GiftCard
                gcGiftCard.m_intGiftCardID = intGiftCardID
                gcGiftCard.m_strCode = strCode
                gcGiftCard.m_dtCreated = dtCreated
                gcGiftCard.m_blnActive = False
                gcGiftCard.m_blnIsVariable = False
                gcGiftCard.m_decInitialValue = decAmount
                gcGiftCard.m_decCurrentValue = decAmount
                gcGiftCard.m_dExpiry = dExpiry

            Else
                ' Reached only when the code exists and its Active column is set.
                Throw New ApplicationException("Gift card already exists, and is active.")
            End If

            scConnection.Close()
        End Using

        Return gcGiftCard

    End Function


    ''' <summary>
    ''' Uses the same mapping as LocalLoadGiftCardID but is keyed by code. It returns Nothing when
    ''' no row matches and throws when the code is not unique.
    ''' </summary>
    Private Shared Function LocalLoadCode(strCode As String) As GiftCard

        Using scConnection As New SqlConnection(g_strConnectionString)

            scConnection.Open()

            Dim gcGiftCard As GiftCard
            Dim strQuery As String

            strQuery = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active], [Expiry] FROM [GiftCard] WHERE [Code] = @Code"
            Using SqlCommand As New SqlClient.SqlCommand(strQuery, scConnection)
                SqlCommand.CommandTimeout = 5
                SqlCommand.Parameters.Add("@Code", SqlDbType.VarChar).Value = strCode

                Using rdrReader As SqlDataReader = SqlCommand.ExecuteReader()

                    Try

                        ' Returning inside the Using blocks still disposes the reader, command and
                        ' connection.
                        If rdrReader.Read = False Then
                            Return Nothing
                        End If
                        gcGiftCard = New GiftCard
                        gcGiftCard.m_intGiftCardID = rdrReader.GetInt32(0)
                        gcGiftCard.m_strCode = rdrReader.GetString(1)
                        gcGiftCard.m_dtCreated = rdrReader.GetDateTime(2)
                        gcGiftCard.m_blnActive = rdrReader.GetBoolean(6) AndAlso rdrReader.IsDBNull(3) = False AndAlso rdrReader.IsDBNull(5) = False
                        If rdrReader.IsDBNull(4) Then
                            gcGiftCard.m_blnIsVariable = True
                        Else
                            gcGiftCard.m_blnIsVariable = False
                            gcGiftCard.m_decInitialValue = rdrReader.GetDecimal(4)
                        End If
                        If rdrReader.IsDBNull(5) = False Then
                            gcGiftCard.m_decCurrentValue = rdrReader.GetDecimal(5)
                        End If
                        If rdrReader.IsDBNull(7) = False Then
                            gcGiftCard.m_dExpiry = rdrReader.GetDateTime(7)
                        End If

                        ' Reading a second row after mapping the first detects duplicate codes;
                        ' the instance built above is then discarded along with the exception.
                        If rdrReader.Read = True Then
                            Throw New ApplicationException("Multiple gift cards found for this code.")
                        End If

                    Finally
                        rdrReader.Close()
                    End Try

                End Using

            End Using

            scConnection.Close()

            Return gcGiftCard

        End Using

    End Function


    ''' <summary>
    ''' Activates a fixed-value card by copying the stored InitialValue into CurrentValue. The
    ''' in-memory checks reject misuse without a round trip, and the transaction then rechecks the
    ''' stored state, because this instance may have been loaded before another change.
    ''' </summary>
    Private Sub LocalActivate()

        If m_blnActive Then
            Throw New ApplicationException("Gift card is already active.")
        End If

        If m_blnIsVariable Then
            Throw New ApplicationException("Gift card requires an amount to be specified when activating.")
        End If

        Using scConnection As New SqlConnection(g_strConnectionString)

            scConnection.Open()

            ' Under RepeatableRead the shared lock taken by the SELECT is held until commit, so
            ' another session cannot change the row between this check and the UPDATE. Leaving the
            ' Using block without Commit rolls everything back.
            Using scTransaction = scConnection.BeginTransaction(IsolationLevel.RepeatableRead)

                Dim strQuery As String

                strQuery = "SELECT [Active] FROM [GiftCard] WHERE [GiftCardID] = @GiftCardID"
                Using scCommand As New SqlCommand(strQuery, scConnection, scTransaction)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.Add("@GiftCardID", SqlDbType.Int).Value = m_intGiftCardID

                    Using rdrReader As SqlDataReader = scCommand.ExecuteReader()
                        Try

                            If rdrReader.Read() = False Then
                                Throw New ApplicationException("Gift card not found.")
                            End If

                            ' Another session may have activated the card after this instance was
                            ' loaded.
                            If rdrReader.GetBoolean(0) Then
                                Throw New ApplicationException("Gift card is already active.")
                            End If

                        Finally
                            rdrReader.Close()
                        End Try
                    End Using
                End Using

                ' The Active = 0 condition guards the update a second time. OUTPUT returns the
                ' server's activation time and the new balance, so no extra SELECT is needed; for
                ' example, InitialValue 50 gives CurrentValue 50.
                strQuery = "UPDATE [GiftCard] SET [Activated] = GETDATE(), [Active] = 1, [CurrentValue] = [InitialValue] " _
                    & "OUTPUT INSERTED.[Activated], INSERTED.[CurrentValue] " _
                    & "WHERE [GiftCardID] = @GiftCardID AND [Active] = 0"

                Using scCommand As New SqlCommand(strQuery, scConnection, scTransaction)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.Add("@GiftCardID", SqlDbType.Int).Value = m_intGiftCardID
                    Using rdrReader As SqlDataReader = scCommand.ExecuteReader
                        Try
                            ' No row back means the row is gone or already active; throwing here
                            ' skips Commit, so disposing the transaction rolls it back.
                            If rdrReader.Read = False Then
                                Throw New ApplicationException("Failed to activate card. Card ID not found.")
                            End If
                            m_dtActivated = rdrReader.GetDateTime(0)
                            m_blnActive = True
                            m_decInitialValue = rdrReader.GetDecimal(1)
                            m_decCurrentValue = rdrReader.GetDecimal(1)
                        Finally
                            rdrReader.Close()
                        End Try
                    End Using
                End Using

                ' Logged inside the same transaction, so the log row and the activation commit or
                ' roll back together; AmountAdded is NULL because no amount was supplied.
                RecordLog(scConnection, scTransaction, m_intGiftCardID, "Activate",
                          Nothing, Nothing, m_decCurrentValue)

                ' Nothing is persisted until this point; an exception anywhere above leaves the
                ' row unchanged.
                scTransaction.Commit()
            End Using
            scConnection.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Activates a variable-value card with a caller-supplied amount, using the same
    ''' check-then-update pattern as the fixed-value overload.
    ''' </summary>
    Private Sub LocalActivate(decAmount As Decimal)

        If m_blnActive Then
            Throw New ApplicationException("Gift card is already active.")
        End If

        ' A fixed card already carries its value, so supplying an amount is refused; the
        ' parameterless overload handles it.
        If m_blnIsVariable = False Then
            Throw New ApplicationException("Gift card is a fixed value. An amount cannot be specified when activating.")
        End If

        Using scConnection As New SqlConnection(g_strConnectionString)

            scConnection.Open()

            Using scTransaction = scConnection.BeginTransaction(IsolationLevel.RepeatableRead)

                Dim strQuery As String

                strQuery = "SELECT [Active] FROM [GiftCard] WHERE [GiftCardID] = @GiftCardID"
                Using scCommand As New SqlCommand(strQuery, scConnection, scTransaction)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.Add("@GiftCardID", SqlDbType.Int).Value = m_intGiftCardID

                    Using rdrReader As SqlDataReader = scCommand.ExecuteReader()
                        Try

                            If rdrReader.Read() = False Then
                                Throw New ApplicationException("Gift card not found.")
                            End If

                            If rdrReader.GetBoolean(0) Then
                                Throw New ApplicationException("Gift card is already active.")
                            End If

                        Finally
                            rdrReader.Close()
                        End Try
                    End Using
                End Using

                ' Both InitialValue and CurrentValue take @Value, so a later load sees a non-NULL
                ' InitialValue and treats the card as fixed. Only Activated is returned, because
                ' the values are already known locally.
                strQuery = "UPDATE [GiftCard] SET [Activated] = GETDATE(), [Active] = 1, [InitialValue] = @Value, [CurrentValue] = @Value " _
                    & "OUTPUT INSERTED.[Activated] " _
                    & "WHERE [GiftCardID] = @GiftCardID"

                Using scCommand As New SqlCommand(strQuery, scConnection, scTransaction)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.Add("@GiftCardID", SqlDbType.Int).Value = m_intGiftCardID
                    scCommand.Parameters.Add("@Value", SqlDbType.Decimal).Value = decAmount
                    Using rdrReader As SqlDataReader = scCommand.ExecuteReader
                        If rdrReader.Read = False Then
                            Throw New ApplicationException("Failed to activate card. Card ID not found.")
                        End If
                        m_dtActivated = rdrReader.GetDateTime(0)
                        m_blnActive = True
                        m_decInitialValue = decAmount
                        m_decCurrentValue = decAmount
                    End Using
                End Using

                ' The activation amount is recorded as AmountAdded.
                RecordLog(scConnection, scTransaction, m_intGiftCardID, "Activate",
                          decAmount, Nothing, m_decCurrentValue)

                scTransaction.Commit()
            End Using
            scConnection.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Subtracts decAmount from the stored balance inside a transaction and logs it. Example: with
    ''' a cached balance of 20, a request of 30 throws before any database work. With a cached 20
    ''' but a stored 10, a request of 15 updates the row to -5, which the later check rejects.
    ''' </summary>
    Private Sub LocalDeductValueFromCard(decAmount As Decimal)

        If m_blnActive = False Then
            Throw New ApplicationException("Gift card has not been activated.")
        End If

        ' This check uses only the cached balance and can pass when the stored balance is lower,
        ' so the result is checked again after the update.
        If m_decCurrentValue < decAmount Then
            Throw New ApplicationException("Insufficient funds available on card.")
        End If

        Using scConnection As New SqlConnection(g_strConnectionString)

            scConnection.Open()

            Using scTransaction = scConnection.BeginTransaction(IsolationLevel.RepeatableRead)

                Dim strQuery As String

                ' The subtraction happens in SQL against the current stored value, and OUTPUT
                ' returns the resulting balance.
                strQuery = "UPDATE [GiftCard] SET [CurrentValue] = [CurrentValue] - @Amount " _
                    & "OUTPUT INSERTED.[CurrentValue] " _
                    & "WHERE [GiftCardID] = @GiftCardID"

                Using scCommand As New SqlCommand(strQuery, scConnection, scTransaction)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters _
                        .Add("@GiftCardID", SqlDbType.Int) _
                        .Value = m_intGiftCardID
                    scCommand.Parameters _
                        .Add("@Amount", SqlDbType.Decimal) _
                        .Value = decAmount
                    Using rdrReader As SqlDataReader = scCommand.ExecuteReader
                        Try

                            If rdrReader.Read = False Then
                                Throw New ApplicationException("Failed to add value to card. Card ID not found.")
                            End If

                            m_decCurrentValue = rdrReader.GetDecimal(0)

                        Finally
                            rdrReader.Close()
                        End Try
                    End Using
                End Using


                ' Throwing before Commit lets disposal of the transaction roll the subtraction
                ' back.
                If m_decCurrentValue < 0 Then
                    Throw New ApplicationException("Insufficient funds available on card.")
                End If

                ' Stored with AmountDeducted set, AmountAdded NULL and the new balance.
                RecordLog(scConnection, scTransaction, m_intGiftCardID, "DeductValue",
                          Nothing, decAmount, m_decCurrentValue)

                scTransaction.Commit()
            End Using
            scConnection.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Adds decAmount to the stored balance inside a transaction and logs it; the new balance is
    ''' taken from the OUTPUT clause through the reader.
    ''' </summary>
    Private Sub LocalAddValueToCard(decAmount As Decimal)

        If m_blnActive = False Then
            Throw New ApplicationException("Gift card has not been activated.")
        End If

        Using scConnection As New SqlConnection(g_strConnectionString)

            scConnection.Open()

            Using scTransaction = scConnection.BeginTransaction(IsolationLevel.RepeatableRead)

                Dim strQuery As String

                ' Example: a stored balance of 12.50 plus 7.50 returns 20.00 through OUTPUT, which
                ' becomes m_decCurrentValue and the logged NewBalance.
                strQuery = "UPDATE [GiftCard] SET [CurrentValue] = [CurrentValue] + @Amount " _
                    & "OUTPUT INSERTED.[CurrentValue] " _
                    & "WHERE [GiftCardID] = @GiftCardID"

                Using scCommand As New SqlCommand(strQuery, scConnection, scTransaction)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters _
                        .Add("@GiftCardID", SqlDbType.Int) _
                        .Value = m_intGiftCardID
                    scCommand.Parameters _
                        .Add("@Amount", SqlDbType.Decimal) _
                        .Value = decAmount
                    scCommand.Parameters _
                        .Add("@CurrentValue", SqlDbType.Decimal) _
                        .Direction = ParameterDirection.Output
                    Using rdrReader As SqlDataReader = scCommand.ExecuteReader
                        Try

                            If rdrReader.Read = False Then
                                Throw New ApplicationException("Failed to add value to card. Card ID not found.")
                            End If

                            m_decCurrentValue = rdrReader.GetDecimal(0)

                        Finally
                            rdrReader.Close()
                        End Try
                    End Using
                End Using


                ' Runs in the same transaction as the update, so a failed log insert undoes the
                ' top-up.
                RecordLog(scConnection, scTransaction, m_intGiftCardID, "AddValue",
                          decAmount, Nothing, m_decCurrentValue)

                scTransaction.Commit()
            End Using
            scConnection.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Writes the expiry directly, without a transaction or log row, and updates the field only
    ''' after the row is found.
    ''' </summary>
    Private Sub LocalSetExpiry(dExpiry As Date?)

        Using scConnection As New SqlConnection(g_strConnectionString)

            scConnection.Open()

            Dim strQuery As String

            strQuery = "UPDATE [GiftCard] SET [Expiry] = @Expiry WHERE [GiftCardID] = @GiftCardID"

            Using scCommand As New SqlClient.SqlCommand(strQuery, scConnection)
                scCommand.CommandTimeout = 5
                scCommand.Parameters _
                        .Add("@GiftCardID", SqlDbType.Int) _
                        .Value = m_intGiftCardID
                scCommand.Parameters _
                        .Add("@Expiry", SqlDbType.DateTime) _
                        .Value = If(dExpiry.HasValue, dExpiry.Value, DBNull.Value)

                ' ExecuteNonQuery returns the number of rows affected; zero means no card has this
                ' ID.
                If scCommand.ExecuteNonQuery = 0 Then
                    Throw New ApplicationException("Failed to add value to card. Card ID not found.")
                End If

                m_dExpiry = dExpiry

            End Using


            scConnection.Close()
        End Using

    End Sub

#End Region

#Region ": Remote loading"

    ''' <summary>
    ''' Fetches the card by ID from the head office service and copies its state into a new
    ''' instance; unlike RemoteLoadCode, faults from this call are not converted.
    ''' </summary>
    Private Shared Function RemoteLoadGiftCardID(intGiftCardID As Integer) As GiftCard
        Dim rgcRemote As PCSWebService.RemoteGiftCard
        rgcRemote = WebService.QueryGiftCardByID(GetAuth(), intGiftCardID)
        Dim gcGiftCard As New GiftCard
        gcGiftCard.LoadFromRemoteGiftCard(rgcRemote)
        Return gcGiftCard
    End Function

    Private Shared Function RemoteLoadCode(strCode As String) As GiftCard
        Dim rgcRemote As PCSWebService.RemoteGiftCard
        Try
            rgcRemote = WebService.QueryGiftCardByCode(GetAuth(), strCode)
        Catch ex As ServiceModel.FaultException
            ' HandleFaultException always throws an ApplicationException holding the trimmed fault
            ' message, so the caller sees that instead of the FaultException.
            HandleFaultException(ex)
            Throw
        End Try
        Dim gcGiftCard As New GiftCard
        gcGiftCard.LoadFromRemoteGiftCard(rgcRemote)
        Return gcGiftCard
    End Function

    Private Shared Function RemoteCreateGiftCard(strCode As String, decAmount As Decimal, dExpiry As Date?) As GiftCard
        Dim rgcRemote As PCSWebService.RemoteGiftCard
        Try
            ' Config.SiteName is sent with this request, as with the other head office writes
            ' except SetGiftCardExpiry.
            rgcRemote = WebService.CreateGiftCardWithExpiry(GetAuth(), strCode, decAmount, Config.SiteName, dExpiry)
        Catch ex As ServiceModel.FaultException
            HandleFaultException(ex)
            Throw
        End Try
        Dim gcGiftCard As New GiftCard
        gcGiftCard.LoadFromRemoteGiftCard(rgcRemote)
        Return gcGiftCard
    End Function

    ''' <summary>
    ''' Each head office operation returns the full card, which replaces every field of this
    ''' instance.
    ''' </summary>
    Private Sub RemoteActivate()
        LoadFromRemoteGiftCard(WebService.ActivateGiftCard(GetAuth(), m_intGiftCardID, Config.SiteName))
    End Sub

    Private Sub RemoteActivate(decAmount As Decimal)
        LoadFromRemoteGiftCard(WebService.ActivateGiftCardWithValue(GetAuth(), m_intGiftCardID, decAmount, Config.SiteName))
    End Sub

    Private Sub RemoteDeductValueFromCard(decAmount As Decimal)
        LoadFromRemoteGiftCard(WebService.DeductValueFromGiftCard(GetAuth(), m_intGiftCardID, decAmount, Config.SiteName))
    End Sub

    Private Sub RemoteAddValueToCard(decAmount As Decimal)
        LoadFromRemoteGiftCard(WebService.AddValueToGiftCard(GetAuth(), m_intGiftCardID, decAmount, Config.SiteName))
    End Sub

    Private Sub RemoteSetExpiry(dExpiry As Date?)
        LoadFromRemoteGiftCard(WebService.SetGiftCardExpiry(GetAuth(), m_intGiftCardID, dExpiry))
    End Sub

    ''' <summary>
    ''' Copies every field, including IsVariable and Activated, so after a remote call this instance
    ''' matches the service's copy.
    ''' </summary>
    Private Sub LoadFromRemoteGiftCard(rgcRemote As PCSWebService.RemoteGiftCard)
        m_intGiftCardID = rgcRemote.GiftCardID
        m_strCode = rgcRemote.Code
        m_dtCreated = rgcRemote.Created
        m_dtActivated = rgcRemote.Activated
        m_decInitialValue = rgcRemote.InitialValue
        m_decCurrentValue = rgcRemote.CurrentValue
        m_blnActive = rgcRemote.Active
        m_blnIsVariable = rgcRemote.IsVariable
        m_dExpiry = rgcRemote.Expiry
    End Sub

    ''' <summary>
    ''' Extracts the first line after the first ": " in a fault message and throws it as an
    ''' ApplicationException. Example: "Server error: Card not found" followed by CRLF and more text
    ''' becomes "Card not found". A message without ": " is passed on whole.
    ''' </summary>
    Private Shared Sub HandleFaultException(ex As ServiceModel.FaultException)
        Dim strMessage As String = ex.Message
        If strMessage.Contains(": ") Then
            ' Adding 2 skips the colon and the space.
            strMessage = strMessage.Substring(strMessage.IndexOf(": ") + 2)
            ' CRLF is tested first so that a trailing CR is not left in the text.
            If strMessage.Contains(vbCrLf) Then
                strMessage = strMessage.Substring(0, strMessage.IndexOf(vbCrLf))
            ElseIf strMessage.Contains(vbCr) Then
                strMessage = strMessage.Substring(0, strMessage.IndexOf(vbCr))
            ElseIf strMessage.Contains(vbLf) Then
                strMessage = strMessage.Substring(0, strMessage.IndexOf(vbLf))
            End If
        End If
        ' Always throws, so this method never returns normally.
        Throw New ApplicationException(strMessage)
    End Sub

#End Region

#Region ": Logging"

    ''' <summary>
    ''' Inserts one audit row for a balance operation on the caller's connection and transaction, so
    ''' the row commits or rolls back with the change it records.
    ''' </summary>
    Private Shared Sub RecordLog(
        scConnection As SqlConnection,
        stTransaction As SqlClient.SqlTransaction,
        intGiftCardID As Integer,
        strOperation As String,
        decAmountAdded As Decimal?,
        decAmountDeducted As Decimal?,
        decNewBalance As Decimal)

        ' The key is generated on the client, so no identity value has to be read back.
        Dim guidGiftCardLogID As Guid = Guid.NewGuid

        Dim strQuery As String
        ' The timestamp is taken by the database server in UTC, not from this machine's clock.
        strQuery = "INSERT INTO [GiftCardLog] " _
            & "([GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], " _
            & "[AmountAdded], [AmountDeducted], [NewBalance], [SiteName]) " _
            & "VALUES " _
            & "(@GiftCardLogID, @GiftCardID, GETUTCDATE(), @Operation, " _
            & "@AmountAdded, @AmountDeducted, @NewBalance, @SiteName)"
        Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
            scCommand.Parameters _
                .Add("@GiftCardLogID", SqlDbType.UniqueIdentifier) _
                .Value = guidGiftCardLogID
            scCommand.Parameters _
                .Add("@GiftCardID", SqlDbType.Int) _
                .Value = intGiftCardID
            scCommand.Parameters _
                .Add("@Operation", SqlDbType.VarChar) _
                .Value = strOperation
            ' A Nothing amount is stored as NULL; each call in this class sets at most one of
            ' AmountAdded and AmountDeducted.
            If decAmountAdded.HasValue Then
                scCommand.Parameters _
                    .Add("@AmountAdded", SqlDbType.Decimal) _
                    .Value = decAmountAdded.Value
            Else
                scCommand.Parameters _
                    .Add("@AmountAdded", SqlDbType.Decimal) _
                    .Value = DBNull.Value
            End If
            If decAmountDeducted.HasValue Then
                scCommand.Parameters _
                    .Add("@AmountDeducted", SqlDbType.Decimal) _
                    .Value = decAmountDeducted.Value
            Else
                scCommand.Parameters _
                    .Add("@AmountDeducted", SqlDbType.Decimal) _
                    .Value = DBNull.Value
            End If
            scCommand.Parameters _
                .Add("@NewBalance", SqlDbType.Decimal) _
                .Value = decNewBalance
            ' Records which site performed the operation.
            scCommand.Parameters _
                .Add("@SiteName", SqlDbType.NVarChar) _
                .Value = Config.SiteName

            scCommand.ExecuteNonQuery()
        End Using
    End Sub

#End Region

#Region ": Web services "

    ''' <summary>
    ''' Resolved once from the xDBSynch table and cached; if no head office row is found, the lookup
    ''' returns Nothing and is repeated on the next access.
    ''' </summary>
    Private Shared ReadOnly Property HeadOffice As Site
        Get
            If m_sHeadOffice Is Nothing Then
                m_sHeadOffice = GetHeadOffice()
            End If
            Return m_sHeadOffice
        End Get
    End Property
    ''' <summary>
    ''' Created lazily on first use and shared by all instances. The endpoint comes from the head
    ''' office URL, so the head office row must exist before any remote call.
    ''' </summary>
    Private Shared ReadOnly Property WebService As PCSWebService.PCSWebServicesSoapClient
        Get
            If m_pwsWebService Is Nothing Then
                m_bhbBinding = New ServiceModel.BasicHttpBinding With {.Name = "PCSWebServicesSoap"}
                m_eaEndpoint = New ServiceModel.EndpointAddress(HeadOffice.Url)
                m_pwsWebService = New PCSWebService.PCSWebServicesSoapClient(m_bhbBinding, m_eaEndpoint)
                ' Opened once here; later calls reuse the same open client.
                m_pwsWebService.Open()
            End If
            Return m_pwsWebService
        End Get
    End Property
    Private Shared m_sHeadOffice As Site
    Private Shared m_bhbBinding As ServiceModel.BasicHttpBinding
    Private Shared m_eaEndpoint As ServiceModel.EndpointAddress
    Private Shared m_pwsWebService As PCSWebService.PCSWebServicesSoapClient
    ''' <summary>
    ''' These three fields cache the head office clock: whether a value is held, the server time
    ''' last fetched, and the local UTC time at which it was fetched.
    ''' </summary>
    Private Shared ms_blnTimestampValid As Boolean
    Private Shared ms_dtTimestamp As Date
    Private Shared ms_dtTimestampQueriedUtc As Date
    ''' <summary>
    ''' Builds the authentication string from an estimate of the head office's current time and its
    ''' password. The service clock is queried at most every 30 minutes; between queries, the
    ''' elapsed local time is added to the cached value. Example: the server reported 09:00 when
    ''' local UTC was 13:00, so at local 13:12 the estimate is 09:12.
    ''' </summary>
    Private Shared Function GetAuth() As String
        Dim dtTimestamp As Date
        ' The first call, or any call more than 30 minutes after the last query, refreshes the
        ' time from the service.
        If ms_blnTimestampValid = False OrElse (Date.UtcNow - ms_dtTimestampQueriedUtc).TotalMinutes > 30 Then
            ms_dtTimestamp = WebService.GetDateTime()
            ms_dtTimestampQueriedUtc = Date.UtcNow
            ms_blnTimestampValid = True
            dtTimestamp = ms_dtTimestamp
        Else
            dtTimestamp = ms_dtTimestamp + (Date.UtcNow - ms_dtTimestampQueriedUtc)
        End If
        Return Security.GenerateAuth(dtTimestamp, HeadOffice.Password)
    End Function

    ''' <summary>
    ''' Reads the head office connection details from the first xDBSynch row that is active and not
    ''' a client. It returns Nothing if there is no such row or any of its four columns is NULL.
    ''' </summary>
    Private Shared Function GetHeadOffice() As Site

        Dim strQuery As String
        Dim shHeadOffice As Site = Nothing

        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()

            strQuery = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchPassword] FROM [xDBSynch] WHERE [DBSynchIsActive] = 1 AND [DBSynchIsClient] = 0;"
            Using scCommand As New SqlClient.SqlCommand(strQuery, scConnection)
                Using srReader As SqlClient.SqlDataReader = scCommand.ExecuteReader
                    Try
                        ' Only the first row is considered, even if several match.
                        If srReader.Read() AndAlso
                           srReader.IsDBNull(srReader.GetOrdinal("DBSynchID")) = False AndAlso
                           srReader.IsDBNull(srReader.GetOrdinal("DBSynchSiteName")) = False AndAlso
                           srReader.IsDBNull(srReader.GetOrdinal("DBSynchURL")) = False AndAlso
                           srReader.IsDBNull(srReader.GetOrdinal("DBSynchPassword")) = False Then
                            shHeadOffice = New Site(
                                srReader("DBSynchID"),
                                srReader("DBSynchSiteName"),
                                srReader("DBSynchURL"),
                                srReader("DBSynchPassword"))
                        End If
                    Catch ex As Exception
                        Throw
                    Finally
                        srReader.Close()
                    End Try
                End Using
            End Using

            scConnection.Close()
        End Using

        Return shHeadOffice

    End Function

#End Region

End Class
