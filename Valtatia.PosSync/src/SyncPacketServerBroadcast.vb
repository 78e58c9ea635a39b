''' <summary>
''' Message from the server with no RequestID. Only OperatorStatusUpdated has a body, and it uses the
''' same layout as NotifyOperatorUpdated in SyncPacketPosRequest: operator code, presence byte,
''' then the optional fields.
''' </summary>
Friend Class SyncPacketServerBroadcast
    Inherits SyncPacket

    ' --------------------------------------------------------------------------------------------
    '  Constructors
    ' --------------------------------------------------------------------------------------------

    Private Sub New()
        ' Only Receive uses this constructor, and it fills the fields from the stream.
        MyBase.New()
    End Sub

    Public Sub New(ByVal spsbtServerBroadcastType As SyncPacketServerBroadcastType, _
                   ByVal intOperatorCode As Integer, _
                   ByVal strTerminal As String, _
                   ByVal lngSaleID As System.Nullable(Of Long), _
                   ByVal decTotal As System.Nullable(Of Decimal), _
                   ByVal blnInTender As System.Nullable(Of Boolean))
        MyBase.New()

        Me.ServerBroadcastType = spsbtServerBroadcastType

        ' OperatorCode is always set here, so OperatorCode.Value in SendInternal cannot throw for
        ' a packet built with this constructor.
        Me.OperatorCode = intOperatorCode
        Me.Terminal = strTerminal
        Me.SaleID = lngSaleID
        Me.Total = decTotal
        Me.InTender = blnInTender
    End Sub

    ' --------------------------------------------------------------------------------------------
    '  Receiving
    ' --------------------------------------------------------------------------------------------

    Public Shared Function Receive(ByVal nsbStream As NetworkStreamBinary) As SyncPacketServerBroadcast
        Receive = New SyncPacketServerBroadcast
        ' No RequestID follows the subtype byte, unlike in the request and response packets.
        Receive.ServerBroadcastType = nsbStream.ReadByte

        ' Any subtype other than OperatorStatusUpdated has no body and leaves every operator field
        ' Nothing.
        Select Case Receive.ServerBroadcastType
            Case SyncPacketServerBroadcastType.OperatorStatusUpdated

                ' Read operator code
                Receive.OperatorCode = nsbStream.ReadInteger

                ' Get nullable fields
                Dim bytNulls As Byte = nsbStream.ReadByte

                ' A clear bit leaves the matching property Nothing, and bits above 8 are ignored.
                If (bytNulls And 1) Then Receive.Terminal = nsbStream.ReadString
                If (bytNulls And 2) Then Receive.SaleID = nsbStream.ReadLong
                If (bytNulls And 4) Then Receive.Total = nsbStream.ReadDecimal
                If (bytNulls And 8) Then Receive.InTender = nsbStream.ReadBoolean
        End Select
    End Function

    ' --------------------------------------------------------------------------------------------
    '  Sending
    ' --------------------------------------------------------------------------------------------

    Protected Overrides Sub SendInternal(ByVal nsbStream As NetworkStreamBinary)
        nsbStream.WriteByte(Me.ServerBroadcastType)

        ' Operator fields set on a packet of any other subtype are not written.
        Select Case Me.ServerBroadcastType
            Case SyncPacketServerBroadcastType.OperatorStatusUpdated

                nsbStream.WriteInteger(OperatorCode.Value)

                ' Figure out which fields are set/null
                Dim bytNulls As Byte = &H0

                ' For example, with only SaleID and InTender set, the byte is 2 Or 8 = &HA,
                ' followed by an 8-byte long and one boolean byte.
                If (Me.Terminal IsNot Nothing) Then bytNulls = bytNulls Or &H1
                If (Me.SaleID.HasValue) Then bytNulls = bytNulls Or &H2
                If (Me.Total.HasValue) Then bytNulls = bytNulls Or &H4
                If (Me.InTender.HasValue) Then bytNulls = bytNulls Or &H8

                ' Write nulls to stream
                nsbStream.WriteByte(bytNulls)

                ' Fields are written in bit order 1, 2, 4, 8 so that the reads in Receive line up.
                If (Me.Terminal IsNot Nothing) Then nsbStream.WriteString(Me.Terminal)
                If (Me.SaleID.HasValue) Then nsbStream.WriteLong(Me.SaleID.Value)
                If (Me.Total.HasValue) Then nsbStream.WriteDecimal(Me.Total.Value)
                If (Me.InTender.HasValue) Then nsbStream.WriteBoolean(Me.InTender.Value)

        End Select
    End Sub

    ' --------------------------------------------------------------------------------------------
    '  Properties
    ' --------------------------------------------------------------------------------------------

    Public Property ServerBroadcastType As SyncPacketServerBroadcastType

    ' Operator status
    Public Property OperatorCode As System.Nullable(Of Int32)
    Public Property Terminal As String
    Public Property SaleID As System.Nullable(Of Int64)
    Public Property Total As System.Nullable(Of Decimal)
    Public Property InTender As System.Nullable(Of Boolean)
End Class
