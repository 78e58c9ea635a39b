' Maps one row of the PosLoyaltyCards table to an object that tracks whether it needs saving and
' notifies bound listeners of edits. The shared Load methods call the private reader constructor
' to build instances from a SqlDataReader, and the nested Ordinals class resolves column positions
' once per reader. Save chooses INSERT or UPDATE from the m_blnIsNew and m_blnIsDirty flags and
' fills a prepared command through SetParams. Property setters set the dirty flag and raise
' PropertyChanged only when a value really changes. AddBalance and DeductBalance change the
' balance in the database first and then copy the returned total into the object, and
' RefreshForUpdate re-reads the row under an update lock.
Imports System.ComponentModel
Imports System.Data.SqlClient

Public Class PosLoyaltyCard
    Implements INotifyPropertyChanged

#Region "Column Names"

    '   [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes]

#End Region


#Region "Properties"

    ''' <summary>
    ''' Raised by the property setters after a real change; direct field writes in the constructors
    ''' and RefreshData bypass it.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Key matched by the WHERE clause of every per-card statement here; the UPDATE writes all
    ''' other columns but finds the row by this value.
    ''' </summary>
    Private m_gCardID As Guid
    Public Property CardID As Guid
        Get
            Return m_gCardID
        End Get
        Set(value As Guid)
            ' Object.Equals on the boxed values means assigning the current value again changes
            ' nothing and raises no event; the same check guards every setter below.
            If Not Object.Equals(m_gCardID, value) Then
                m_gCardID = value
                m_blnIsDirty = True
                RaisePropertyChanged("CardID")
            End If
        End Set
    End Property

    Private m_strCardNumber As String
    Public Property CardNumber As String
        Get
            Return m_strCardNumber
        End Get
        Set(value As String)
            If Not Object.Equals(m_strCardNumber, value) Then
                m_strCardNumber = value
                m_blnIsDirty = True
                RaisePropertyChanged("CardNumber")
            End If
        End Set
    End Property

    Private m_blnCardActive As Boolean
    Public Property CardActive As Boolean
        Get
            Return m_blnCardActive
        End Get
        Set(value As Boolean)
            If Not Object.Equals(m_blnCardActive, value) Then
                m_blnCardActive = value
                m_blnIsDirty = True
                RaisePropertyChanged("CardActive")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Balance in points, stored in a BigInt column; AddBalance and DeductBalance overwrite it with
    ''' the total the database returns.
    ''' </summary>
    Private m_lngCardBalance As Long
    Public Property CardBalance As Long
        Get
            Return m_lngCardBalance
        End Get
        Set(value As Long)
            If Not Object.Equals(m_lngCardBalance, value) Then
                m_lngCardBalance = value
                m_blnIsDirty = True
                RaisePropertyChanged("CardBalance")
            End If
        End Set
    End Property

    Private m_dCardCreatedDate As Date
    Public Property CardCreatedDate As Date
        Get
            Return m_dCardCreatedDate
        End Get
        Set(value As Date)
            If Not Object.Equals(m_dCardCreatedDate, value) Then
                m_dCardCreatedDate = value
                m_blnIsDirty = True
                RaisePropertyChanged("CardCreatedDate")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nullable, as is CustomerID below; SetParams writes Nothing as DBNull.
    ''' </summary>
    Private m_dCardIssuedDate As Date?
    Public Property CardIssuedDate As Date?
        Get
            Return m_dCardIssuedDate
        End Get
        Set(value As Date?)
            If Not Object.Equals(m_dCardIssuedDate, value) Then
                m_dCardIssuedDate = value
                m_blnIsDirty = True
                RaisePropertyChanged("CardIssuedDate")
            End If
        End Set
    End Property

    Private m_lngCustomerID As Long?
    Public Property CustomerID As Long?
        Get
            Return m_lngCustomerID
        End Get
        Set(value As Long?)
            If Not Object.Equals(m_lngCustomerID, value) Then
                m_lngCustomerID = value
                m_blnIsDirty = True
                RaisePropertyChanged("CustomerID")
            End If
        End Set
    End Property

    Private m_strNotes As String
    Public Property Notes As String
        Get
            Return m_strNotes
        End Get
        Set(value As String)
            If Not Object.Equals(m_strNotes, value) Then
                m_strNotes = value
                m_blnIsDirty = True
                RaisePropertyChanged("Notes")
            End If
        End Set
    End Property

    ''' <summary>
    ''' m_blnIsNew makes Save insert and takes priority over m_blnIsDirty; m_blnIsDirty makes Save
    ''' update a loaded record. A successful write or RefreshData clears both flags.
    ''' </summary>
    Private m_blnIsNew As Boolean
    Private m_blnIsDirty As Boolean

#End Region

#Region "Object Life"

    ''' <summary>
    ''' Leaves all fields at their defaults and marks the object new, so the caller sets CardID and
    ''' the other values through the properties before the first Save inserts the row.
    ''' </summary>
    Public Sub New()

        m_blnIsNew = True

    End Sub

    ''' <summary>
    ''' Generates a fresh CardID and stamps both dates with the local current time. Fields are
    ''' written directly, so no PropertyChanged is raised and m_blnIsDirty stays False, yet Save
    ''' still inserts because it checks m_blnIsNew first.
    ''' </summary>
    Public Sub New(strCardNumber As String, blnActive As Boolean, lngBalance As Long, lngCustomerID As Long?, strNotes As String)

        m_gCardID = Guid.NewGuid()
        m_strCardNumber = strCardNumber
        m_blnCardActive = blnActive
        m_lngCardBalance = lngBalance
        m_dCardCreatedDate = Date.Now
        m_dCardIssuedDate = Date.Now
        m_lngCustomerID = lngCustomerID
        m_strNotes = strNotes

        m_blnIsNew = True

    End Sub


    ''' <summary>
    ''' Builds a record from the reader's current row, so the caller must already have called Read
    ''' and built oOrds from the same reader. m_blnIsNew and m_blnIsDirty keep their False defaults,
    ''' so Save on an unchanged loaded record sends nothing.
    ''' </summary>
    Private Sub New(drReader As SqlDataReader, oOrds As Ordinals)

        m_gCardID = If(drReader(oOrds.CardID), New Guid())

        m_strCardNumber = drReader(oOrds.CardNumber)
        m_blnCardActive = drReader(oOrds.CardActive)
        m_lngCardBalance = drReader(oOrds.CardBalance)
        m_dCardCreatedDate = drReader(oOrds.CardCreatedDate)
        m_dCardIssuedDate = ItemNull(Of Date)(drReader, oOrds.CardIssuedDate)
        m_lngCustomerID = ItemNull(Of Long)(drReader, oOrds.CustomerID)
        m_strNotes = drReader(oOrds.Notes)

    End Sub

#End Region

#Region "Helper Methods"

    Private Sub RaisePropertyChanged(strProperty As String)

        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strProperty))

    End Sub


    ''' <summary>
    ''' Copies every field into a command built by CreateInsert or CreateUpdate, addressing
    ''' parameters by the positions in oOrds, which must come from that same command.
    ''' </summary>
    Private Sub SetParams(scCommand As SqlCommand, oOrds As Ordinals)

        scCommand.Parameters(oOrds.CardID).Value = m_gCardID
        scCommand.Parameters(oOrds.CardNumber).Value = m_strCardNumber
        scCommand.Parameters(oOrds.CardActive).Value = m_blnCardActive
        scCommand.Parameters(oOrds.CardBalance).Value = m_lngCardBalance
        scCommand.Parameters(oOrds.CardCreatedDate).Value = m_dCardCreatedDate
        ' If returns the boxed value when the nullable has one and DBNull.Value otherwise; for
        ' example, CustomerID Nothing is sent as NULL.
        scCommand.Parameters(oOrds.CardIssuedDate).Value = If(m_dCardIssuedDate, DBNull.Value)
        scCommand.Parameters(oOrds.CustomerID).Value = If(m_lngCustomerID, DBNull.Value)
        scCommand.Parameters(oOrds.Notes).Value = m_strNotes

    End Sub


    ''' <summary>
    ''' Applies the same column mapping as the reader constructor to an existing object, which then
    ''' counts as saved and unchanged; PropertyChanged is not raised for the overwritten values.
    ''' </summary>
    Private Sub RefreshData(drReader As SqlDataReader, oOrds As Ordinals)

        m_gCardID = If(drReader(oOrds.CardID), New Guid())

        m_strCardNumber = drReader(oOrds.CardNumber)
        m_blnCardActive = drReader(oOrds.CardActive)
        m_lngCardBalance = drReader(oOrds.CardBalance)
        m_dCardCreatedDate = drReader(oOrds.CardCreatedDate)
        m_dCardIssuedDate = ItemNull(Of Date)(drReader, oOrds.CardIssuedDate)
        m_lngCustomerID = ItemNull(Of Long)(drReader, oOrds.CustomerID)
        m_strNotes = drReader(oOrds.Notes)

        m_blnIsNew = False
        m_blnIsDirty = False

    End Sub

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Reloads this card's row by CardID WITH (UPDLOCK). Inside a transaction, other sessions
    ''' asking for an update lock on the row wait until the transaction ends; without one the lock
    ''' lasts only for the statement. Unsaved edits are replaced by the stored values.
    ''' </summary>
    Public Sub RefreshForUpdate(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing)

        Const strSqlRead As String =
            "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes]" & vbCrLf &
            "FROM [PosLoyaltyCards]" & vbCrLf &
            "WITH (UPDLOCK)" & vbCrLf &
            "WHERE [CardID] = @CardID"

        Dim oOrds As Ordinals

        Using scCommand As New SqlCommand(strSqlRead, scConnection, stTransaction)

            scCommand.Parameters.Add("@CardID", SqlDbType.UniqueIdentifier).Value = m_gCardID

            Using drReader As SqlDataReader = scCommand.ExecuteReader()

                Try
                    oOrds = New Ordinals(drReader)

                    If drReader.Read() Then

                        RefreshData(drReader, oOrds)

                    Else
                        ' No row matches this CardID, so the method throws rather than keep the
                        ' old values.
                        Throw New ApplicationException("Loyalty card disappeared from database.")
                    End If
                Finally
                    drReader.Close()
                End Try

            End Using

        End Using

    End Sub


    ''' <summary>
    ''' Adds to the stored balance in a single statement, so a change made between a read and a
    ''' write cannot be lost, and takes the new total from the OUTPUT clause. Example: stored 120
    ''' plus lngPointsToAdd 30 returns 150. Setting CardBalance marks the object dirty, so a later
    ''' Save rewrites the whole row.
    ''' </summary>
    Public Sub AddBalance(lngPointsToAdd As Long, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing)

        Const strSqlUpdate As String =
            "UPDATE [PosLoyaltyCards] SET [CardBalance] = [CardBalance] + @Points OUTPUT [INSERTED].[CardBalance] WHERE [CardID] = @CardID"

        Using scCommand As New SqlCommand(strSqlUpdate, scConnection, stTransaction)

            scCommand.Parameters.Add("@CardID", SqlDbType.UniqueIdentifier).Value = m_gCardID
            scCommand.Parameters.Add("@Points", SqlDbType.BigInt).Value = lngPointsToAdd

            Dim oResult As Object = scCommand.ExecuteScalar()
            ' Nothing comes back when no row matches the CardID; the local balance then stays as
            ' it was and no error is raised.
            If oResult IsNot Nothing Then Me.CardBalance = CLng(oResult)

        End Using

    End Sub

    ''' <summary>
    ''' Deducts only if the result stays at or above zero, which the WHERE clause checks in the same
    ''' statement. Example: with 50 stored, deducting 30 updates the row to 20 and returns True.
    ''' Deducting 80 gives 50 - 80 = -30, so no row matches, ExecuteScalar returns Nothing and the
    ''' method returns False without touching the local balance. A missing card also returns False.
    ''' </summary>
    Public Function DeductBalance(lngPointsToDeduct As Long, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Boolean

        Const strSqlUpdate As String =
            "UPDATE [PosLoyaltyCards] SET [CardBalance] = [CardBalance] - @Points OUTPUT [INSERTED].[CardBalance] WHERE [CardID] = @CardID AND [CardBalance] - @Points >= 0"

        Dim oResult As Object
        Using scCommand As New SqlCommand(strSqlUpdate, scConnection, stTransaction)

            scCommand.Parameters.Add("@CardID", SqlDbType.UniqueIdentifier).Value = m_gCardID
            scCommand.Parameters.Add("@Points", SqlDbType.BigInt).Value = lngPointsToDeduct

            oResult = scCommand.ExecuteScalar()

        End Using

        If oResult IsNot Nothing Then
            Me.CardBalance = CLng(oResult)
            Return True
        Else
            Return False
        End If

    End Function


    ''' <summary>
    ''' Reads every row of the table, and an empty table gives an empty list. Ordinals are resolved
    ''' once before the loop and reused for each row.
    ''' </summary>
    Public Shared Function Load(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of PosLoyaltyCard)

        Dim oOrds As Ordinals
        Dim lstRecords As New List(Of PosLoyaltyCard)

        Const strSqlRead As String =
            "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes]" & vbCrLf &
            "FROM [PosLoyaltyCards]"

        Using scCommand As New SqlCommand(strSqlRead, scConnection, stTransaction)

            Using drReader As SqlDataReader = scCommand.ExecuteReader()

                Try
                    oOrds = New Ordinals(drReader)

                    While drReader.Read()

                        lstRecords.Add(New PosLoyaltyCard(drReader, oOrds))

                    End While
                Finally
                    drReader.Close()
                End Try

            End Using

        End Using

        Return lstRecords

    End Function

    ''' <summary>
    ''' Returns Nothing when no card has this ID.
    ''' </summary>
    Public Shared Function LoadByID(gCardID As Guid, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As PosLoyaltyCard

        Dim oOrds As Ordinals
        Dim oRecord As PosLoyaltyCard = Nothing

        Const strSqlRead As String =
            "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes]" & vbCrLf &
            "FROM [PosLoyaltyCards]" & vbCrLf &
            "WHERE [CardID] = @CardID"

        Using scCommand As New SqlCommand(strSqlRead, scConnection, stTransaction)

            scCommand.Parameters.Add("@CardID", SqlDbType.UniqueIdentifier).Value = gCardID

            Using drReader As SqlDataReader = scCommand.ExecuteReader()

                Try
                    oOrds = New Ordinals(drReader)

                    If drReader.Read() Then

                        oRecord = New PosLoyaltyCard(drReader, oOrds)

                    End If
                Finally
                    drReader.Close()
                End Try

            End Using

        End Using

        Return oRecord

    End Function

    ''' <summary>
    ''' Returns Nothing when no card has this number; TOP 1 limits the result to one row when
    ''' several cards match.
    ''' </summary>
    Public Shared Function LoadByCardNumber(strCardNumber As String, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As PosLoyaltyCard

        Dim oOrds As Ordinals
        Dim oRecord As PosLoyaltyCard = Nothing

        Const strSqlRead As String =
            "SELECT TOP 1 [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes]" & vbCrLf &
            "FROM [PosLoyaltyCards]" & vbCrLf &
            "WHERE [CardNumber] = @CardNumber"

        Using scCommand As New SqlCommand(strSqlRead, scConnection, stTransaction)

            scCommand.Parameters.Add("@CardNumber", SqlDbType.VarChar).Value = strCardNumber

            Using drReader As SqlDataReader = scCommand.ExecuteReader()

                Try
                    oOrds = New Ordinals(drReader)

                    If drReader.Read() Then

                        oRecord = New PosLoyaltyCard(drReader, oOrds)

                    End If
                Finally
                    drReader.Close()
                End Try

            End Using

        End Using

        Return oRecord

    End Function

    ''' <summary>
    ''' Inserts when the object is new, updates when it was loaded and is dirty, and otherwise sends
    ''' nothing. Flags are cleared only after ExecuteNonQuery returns, so a failed write leaves them
    ''' set and a later Save retries the same statement.
    ''' </summary>
    Public Sub Save(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing)

        If m_blnIsNew Then

            Using scCommand = CreateInsert(scConnection, stTransaction)
                SetParams(scCommand, New Ordinals(scCommand))
                scCommand.ExecuteNonQuery()
            End Using

            m_blnIsNew = False
            m_blnIsDirty = False

        ElseIf m_blnIsDirty Then

            Using scCommand = CreateUpdate(scConnection, stTransaction)
                SetParams(scCommand, New Ordinals(scCommand))
                scCommand.ExecuteNonQuery()
            End Using

            m_blnIsDirty = False

        End If

    End Sub

    ''' <summary>
    ''' Deletes by CardID only and leaves the object's flags unchanged.
    ''' </summary>
    Public Sub Delete(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing)

        Using scCommand = CreateDelete(scConnection, stTransaction)
            ' Index 0 is @CardID, the only parameter CreateDelete adds.
            scCommand.Parameters(0).Value = m_gCardID
            scCommand.ExecuteNonQuery()
        End Using

    End Sub

    ''' <summary>
    ''' Splits the list into new and dirty records, then runs each group through one reused command
    ''' whose parameter values are rewritten per record; records that are neither are skipped. Each
    ''' record's flags are cleared right after its own statement succeeds, so after a failure
    ''' partway through, earlier records count as saved and the rest keep their flags.
    ''' </summary>
    Public Shared Sub Save(lstRecords As List(Of PosLoyaltyCard), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing)

        Dim mNewRecords As New LinkedList(Of PosLoyaltyCard)
        Dim mEditedRecords As New LinkedList(Of PosLoyaltyCard)

        For Each oRecord In lstRecords
            If oRecord.m_blnIsNew Then
                mNewRecords.AddLast(oRecord)
            ElseIf oRecord.m_blnIsDirty Then
                mEditedRecords.AddLast(oRecord)
            End If
        Next

        Dim oOrds As Ordinals

        If mNewRecords.Count > 0 Then

            Using scCommand = CreateInsert(scConnection, stTransaction)
                ' Parameter positions are resolved once per command and reused for every record in
                ' the group.
                oOrds = New Ordinals(scCommand)
                While mNewRecords.Count > 0
                    With mNewRecords.First.Value
                        .SetParams(scCommand, oOrds)
                        scCommand.ExecuteNonQuery()
                        .m_blnIsNew = False
                        .m_blnIsDirty = False
                    End With
                    mNewRecords.RemoveFirst()
                End While
            End Using

        End If

        If mEditedRecords.Count > 0 Then

            Using scCommand = CreateUpdate(scConnection, stTransaction)
                oOrds = New Ordinals(scCommand)
                While mEditedRecords.Count > 0
                    With mEditedRecords.First.Value
                        .SetParams(scCommand, oOrds)
                        scCommand.ExecuteNonQuery()
                        .m_blnIsDirty = False
                    End With
                    mEditedRecords.RemoveFirst()
                End While
            End Using

        End If

    End Sub

#End Region

#Region "Command Functions"

    ''' <summary>
    ''' Returns a prepared INSERT whose parameters have types but no values, to be filled by
    ''' SetParams. The parameter names must match those looked up by Ordinals(SqlCommand).
    ''' </summary>
    Private Shared Function CreateInsert(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand

        Const strSqlInsert As String =
            "INSERT INTO [PosLoyaltyCards] ([CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes])" & vbCrLf &
            "VALUES (@CardID, @CardNumber, @CardActive, @CardBalance, @CardCreatedDate, @CardIssuedDate, @CustomerID, @Notes)"

        Dim scCommand As New SqlCommand(strSqlInsert, scConnection, stTransaction)
        With scCommand.Parameters
            .Add("@CardID", SqlDbType.UniqueIdentifier)
            .Add("@CardNumber", SqlDbType.VarChar)
            .Add("@CardActive", SqlDbType.Bit)
            .Add("@CardBalance", SqlDbType.BigInt)
            .Add("@CardCreatedDate", SqlDbType.DateTime)
            .Add("@CardIssuedDate", SqlDbType.DateTime)
            .Add("@CustomerID", SqlDbType.BigInt)
            .Add("@Notes", SqlDbType.NVarChar)
        End With
        Return scCommand

    End Function

    Private Shared Function CreateUpdate(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand

        Const strSqlUpdate As String =
            "UPDATE [PosLoyaltyCards] SET [CardNumber] = @CardNumber, [CardActive] = @CardActive, [CardBalance] = @CardBalance, [CardCreatedDate] = @CardCreatedDate, [CardIssuedDate] = @CardIssuedDate, [CustomerID] = @CustomerID, [Notes] = @Notes" & vbCrLf &
            "WHERE [CardID] = @CardID"

        Dim scCommand As New SqlCommand(strSqlUpdate, scConnection, stTransaction)
        With scCommand.Parameters
            .Add("@CardID", SqlDbType.UniqueIdentifier)
            .Add("@CardNumber", SqlDbType.VarChar)
            .Add("@CardActive", SqlDbType.Bit)
            .Add("@CardBalance", SqlDbType.BigInt)
            .Add("@CardCreatedDate", SqlDbType.DateTime)
            .Add("@CardIssuedDate", SqlDbType.DateTime)
            .Add("@CustomerID", SqlDbType.BigInt)
            .Add("@Notes", SqlDbType.NVarChar)
        End With
        Return scCommand

    End Function

    ''' <summary>
    ''' Single-parameter command that Delete fills by index.
    ''' </summary>
    Private Shared Function CreateDelete(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand

        Const strSqlDelete As String =
            "DELETE FROM [PosLoyaltyCards]" & vbCrLf &
            "WHERE [CardID] = @CardID"

        Dim scCommand As New SqlCommand(strSqlDelete, scConnection, stTransaction)
        scCommand.Parameters.Add("@CardID", SqlDbType.UniqueIdentifier)
        Return scCommand

    End Function

#End Region

#Region "Helper Class"

    'Class to store ordinal number of columns according to SqlReader
    Private Class Ordinals

        ''' <summary>
        ''' Hold column positions from a reader or parameter positions from a command, depending on
        ''' which constructor built the object.
        ''' </summary>
        Public ReadOnly CardID As Integer
        Public ReadOnly CardNumber As Integer
        Public ReadOnly CardActive As Integer
        Public ReadOnly CardBalance As Integer
        Public ReadOnly CardCreatedDate As Integer
        Public ReadOnly CardIssuedDate As Integer
        Public ReadOnly CustomerID As Integer
        Public ReadOnly Notes As Integer

        ''' <summary>
        ''' GetOrdinal throws when a named column is missing, so every SELECT used with this
        ''' constructor must return all eight columns.
        ''' </summary>
        Public Sub New(drReader As SqlDataReader)

            CardID = drReader.GetOrdinal("CardID")
            CardNumber = drReader.GetOrdinal("CardNumber")
            CardActive = drReader.GetOrdinal("CardActive")
            CardBalance = drReader.GetOrdinal("CardBalance")
            CardCreatedDate = drReader.GetOrdinal("CardCreatedDate")
            CardIssuedDate = drReader.GetOrdinal("CardIssuedDate")
            CustomerID = drReader.GetOrdinal("CustomerID")
            Notes = drReader.GetOrdinal("Notes")

        End Sub

        ''' <summary>
        ''' SqlParameterCollection.IndexOf returns -1 for an unknown name, and SetParams would then
        ''' throw when it indexes that position.
        ''' </summary>
        Public Sub New(scCommand As SqlCommand)

            CardID = scCommand.Parameters.IndexOf("@CardID")
            CardNumber = scCommand.Parameters.IndexOf("@CardNumber")
            CardActive = scCommand.Parameters.IndexOf("@CardActive")
            CardBalance = scCommand.Parameters.IndexOf("@CardBalance")
            CardCreatedDate = scCommand.Parameters.IndexOf("@CardCreatedDate")
            CardIssuedDate = scCommand.Parameters.IndexOf("@CardIssuedDate")
            CustomerID = scCommand.Parameters.IndexOf("@CustomerID")
            Notes = scCommand.Parameters.IndexOf("@Notes")

        End Sub

        ''' <summary>
        ''' Looks up DataTable columns by the same parameter-style names;
        ''' DataColumnCollection.IndexOf returns -1 for any name not found.
        ''' </summary>
        Public Sub New(dtTable As DataTable)

            CardID = dtTable.Columns.IndexOf("@CardID")
            CardNumber = dtTable.Columns.IndexOf("@CardNumber")
            CardActive = dtTable.Columns.IndexOf("@CardActive")
            CardBalance = dtTable.Columns.IndexOf("@CardBalance")
            CardCreatedDate = dtTable.Columns.IndexOf("@CardCreatedDate")
            CardIssuedDate = dtTable.Columns.IndexOf("@CardIssuedDate")
            CustomerID = dtTable.Columns.IndexOf("@CustomerID")
            Notes = dtTable.Columns.IndexOf("@Notes")

        End Sub

    End Class

#End Region


End Class
