''' <summary>
''' A request from a POS client, marked by a subtype byte and a RequestID. Each public constructor
''' fills the fields its subtype needs and draws a new RequestID. Receive rebuilds a packet from the
''' stream through the private constructor. SendInternal writes the subtype, the RequestID and only
''' the fields that subtype uses. NotifyOperatorUpdated adds a presence byte, so each optional field
''' is sent only when it is set.
''' </summary>
Friend Class SyncPacketPosRequest
    Inherits SyncPacket

    ' --------------------------------------------------------------------------------------------
    '  Constructors
    ' --------------------------------------------------------------------------------------------

    Private Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Every public constructor draws a fresh GUID, so each new request has its own RequestID for
    ''' responses to copy back.
    ''' </summary>
    Public Sub New(ByVal spprtPosRequestType As SyncPacketPosRequestType)
        MyBase.New()

        Me.PosRequestType = spprtPosRequestType

        Me.RequestID = System.Guid.NewGuid
    End Sub

    Public Sub New(ByVal spprtPosRequestType As SyncPacketPosRequestType, _
                   ByVal strClientName As String, _
                   ByVal vClientVersion As System.Version)
        MyBase.New()

        Me.PosRequestType = spprtPosRequestType

        Me.RequestID = System.Guid.NewGuid

        Me.ClientName = strClientName
        Me.ClientVersion = vClientVersion
    End Sub

    ''' <summary>
    ''' The argument's type chooses the overload. An Integer argument such as the literal 5 binds to
    ''' the operator-code constructor below, while a Long such as 5L binds here as a sale ID.
    ''' </summary>
    Public Sub New(ByVal spprtPosRequestType As SyncPacketPosRequestType, ByVal lngSaleID As Long)
        MyBase.New()

        Me.PosRequestType = spprtPosRequestType

        Me.RequestID = System.Guid.NewGuid

        Me.SaleID = lngSaleID
    End Sub


    Public Sub New(ByVal spprtPosRequestType As SyncPacketPosRequestType, ByVal intOperatorCode As Integer)
        MyBase.New()

        Me.PosRequestType = spprtPosRequestType

        Me.RequestID = System.Guid.NewGuid

        Me.OperatorCode = intOperatorCode
    End Sub

    ''' <summary>
    ''' This constructor suits NotifySaleInTender, whose body sends both SaleID and InTender.
    ''' </summary>
    Public Sub New(ByVal spprtPosRequestType As SyncPacketPosRequestType, ByVal lngSaleID As Long, ByVal blnTenderState As Boolean)
        MyBase.New()

        Me.PosRequestType = spprtPosRequestType

        Me.RequestID = System.Guid.NewGuid

        Me.SaleID = lngSaleID
        Me.InTender = blnTenderState
    End Sub

    ''' <summary>
    ''' This constructor suits NotifyOperatorUpdated. The operator code is required, while Terminal,
    ''' SaleID, Total and InTender may each be Nothing and are then left out of the body.
    ''' </summary>
    Public Sub New(ByVal spprtPosRequestType As SyncPacketPosRequestType, _
                   ByVal intOperatorCode As Integer, _
                   ByVal strTerminal As String, _
                   ByVal lngSaleID As System.Nullable(Of Long), _
                   ByVal decTotal As System.Nullable(Of Decimal), _
                   ByVal blnTenderState As System.Nullable(Of Boolean))
        MyBase.New()

        Me.PosRequestType = spprtPosRequestType

        Me.RequestID = System.Guid.NewGuid

        Me.OperatorCode = intOperatorCode

        Me.Terminal = strTerminal
        Me.SaleID = lngSaleID
        Me.Total = decTotal
        Me.InTender = blnTenderState
    End Sub

    ' --------------------------------------------------------------------------------------------
    '  Receiving
    ' --------------------------------------------------------------------------------------------

    Public Shared Function Receive(ByVal nsbStream As NetworkStreamBinary) As SyncPacketPosRequest
        ' The private constructor is used so the RequestID comes from the stream instead of being
        ' newly generated.
        Dim sppr As New SyncPacketPosRequest
        sppr.PosRequestType = nsbStream.ReadByte

        sppr.RequestID = nsbStream.ReadGuid

        ' Ping, NotifyClientOffline, RequestOperatorStatuses and any unknown value read nothing
        ' more and leave every optional property unset.
        Select Case sppr.PosRequestType
            Case SyncPacketPosRequestType.RequestSaleOwnership
                sppr.SaleID = nsbStream.ReadLong
            Case SyncPacketPosRequestType.NotifySaleCreated
                sppr.SaleID = nsbStream.ReadLong
            Case SyncPacketPosRequestType.NotifySaleInTender
                sppr.SaleID = nsbStream.ReadLong
                sppr.InTender = nsbStream.ReadBoolean
            Case SyncPacketPosRequestType.NotifySaleCompleted
                sppr.SaleID = nsbStream.ReadLong
            Case SyncPacketPosRequestType.NotifySaleUnloaded
                sppr.SaleID = nsbStream.ReadLong
            Case SyncPacketPosRequestType.NotifyClientOnline
                sppr.ClientName = nsbStream.ReadString
                sppr.ClientVersion = nsbStream.ReadVersion
            Case SyncPacketPosRequestType.RequestOperatorLogOn
                sppr.OperatorCode = nsbStream.ReadInteger
            Case SyncPacketPosRequestType.NotifyOperatorUpdated

                ' Read operator code
                sppr.OperatorCode = nsbStream.ReadInteger

                ' Get nullable fields
                Dim bytNulls As Byte = nsbStream.ReadByte

                ' A clear bit leaves the matching property Nothing. The fields are read in the
                ' same fixed order that SendInternal writes them.
                If (bytNulls And 1) Then sppr.Terminal = nsbStream.ReadString
                If (bytNulls And 2) Then sppr.SaleID = nsbStream.ReadLong
                If (bytNulls And 4) Then sppr.Total = nsbStream.ReadDecimal
                If (bytNulls And 8) Then sppr.InTender = nsbStream.ReadBoolean

            Case SyncPacketPosRequestType.NotifyOperatorLoggedOff
                sppr.OperatorCode = nsbStream.ReadInteger
            Case SyncPacketPosRequestType.NotifySaleDeleted
                sppr.SaleID = nsbStream.ReadLong
        End Select

        Return sppr
    End Function

    ' --------------------------------------------------------------------------------------------
    '  Sending
    ' --------------------------------------------------------------------------------------------

    Protected Overrides Sub SendInternal(ByVal nsbStream As NetworkStreamBinary)
        ' After the packet-type byte comes the subtype byte, the 16-byte RequestID, then the
        ' subtype's fields.
        nsbStream.WriteByte(Me.PosRequestType)

        nsbStream.WriteGuid(Me.RequestID)

        Select Case Me.PosRequestType
            Case SyncPacketPosRequestType.Ping
                ' Nothing (Yet)
            Case SyncPacketPosRequestType.RequestSaleOwnership
                ' .Value throws InvalidOperationException when the field was never set, so each
                ' subtype must be built with a constructor that sets the fields it sends.
                nsbStream.WriteLong(SaleID.Value)
            Case SyncPacketPosRequestType.NotifySaleCreated
                nsbStream.WriteLong(SaleID.Value)
            Case SyncPacketPosRequestType.NotifySaleInTender
                nsbStream.WriteLong(SaleID.Value)
                nsbStream.WriteBoolean(InTender.Value)
            Case SyncPacketPosRequestType.NotifySaleCompleted
                nsbStream.WriteLong(SaleID.Value)
            Case SyncPacketPosRequestType.NotifySaleUnloaded
                nsbStream.WriteLong(SaleID.Value)
            Case SyncPacketPosRequestType.NotifyClientOnline
                nsbStream.WriteString(ClientName)
                nsbStream.WriteVersion(ClientVersion)
            Case SyncPacketPosRequestType.NotifyClientOffline
                ' Nothing (Yet)
            Case SyncPacketPosRequestType.RequestOperatorStatuses
                ' Nothing (Yet)
            Case SyncPacketPosRequestType.RequestOperatorLogOn
                nsbStream.WriteInteger(OperatorCode.Value)
            Case SyncPacketPosRequestType.NotifyOperatorUpdated

                nsbStream.WriteInteger(OperatorCode.Value)

                ' Figure out which fields are set/null
                Dim bytNulls As Byte = &H0

                ' The presence bits are 1 Terminal, 2 SaleID, 4 Total and 8 InTender. For example,
                ' with only Terminal "T1" and Total set, the byte is &H5, followed by a two-byte
                ' length, the 2 string bytes and a 16-byte decimal.
                If (Me.Terminal IsNot Nothing) Then bytNulls = bytNulls Or &H1
                If (Me.SaleID.HasValue) Then bytNulls = bytNulls Or &H2
                If (Me.Total.HasValue) Then bytNulls = bytNulls Or &H4
                If (Me.InTender.HasValue) Then bytNulls = bytNulls Or &H8

                ' Write nulls to stream
                nsbStream.WriteByte(bytNulls)

                ' Writes must follow the bit order 1, 2, 4, 8, because Receive reads in that order
                ' and would otherwise decode fields from the wrong bytes.
                If (Me.Terminal IsNot Nothing) Then nsbStream.WriteString(Me.Terminal)
                If (Me.SaleID.HasValue) Then nsbStream.WriteLong(Me.SaleID.Value)
                If (Me.Total.HasValue) Then nsbStream.WriteDecimal(Me.Total.Value)
                If (Me.InTender.HasValue) Then nsbStream.WriteBoolean(Me.InTender.Value)

            Case SyncPacketPosRequestType.NotifyOperatorLoggedOff
                nsbStream.WriteInteger(OperatorCode.Value)
            Case SyncPacketPosRequestType.NotifySaleDeleted
                nsbStream.WriteLong(SaleID.Value)
        End Select
    End Sub

    ' --------------------------------------------------------------------------------------------
    '  Properties
    ' --------------------------------------------------------------------------------------------

    Public Property PosRequestType As SyncPacketPosRequestType
    Public Property RequestID As System.Guid
    Public Property ClientName As String
    Public Property ClientVersion As Version
    ''' <summary>
    ''' Nullable fields tell "not sent" apart from a zero value, and which ones are filled depends
    ''' on PosRequestType.
    ''' </summary>
    Public Property OperatorCode As System.Nullable(Of Int32)
    Public Property Terminal As String
    Public Property SaleID As System.Nullable(Of Int64)
    Public Property Total As System.Nullable(Of Decimal)
    Public Property InTender As System.Nullable(Of Boolean)
End Class
