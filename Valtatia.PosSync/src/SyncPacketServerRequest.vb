''' <summary>
''' A request sent by the server to a POS client, identified by a fresh RequestID that a
''' SyncPacketPosResponse can echo. The body is the subtype byte, the 16-byte RequestID, and at most
''' one field: a sale ID for RequestUnloadSale or an operator code for RequestLogOutOperator.
''' </summary>
Friend Class SyncPacketServerRequest
    Inherits SyncPacket

    ' --------------------------------------------------------------------------------------------
    '  Constructors
    ' --------------------------------------------------------------------------------------------

    Private Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal spsrtServerRequestType As SyncPacketServerRequestType)
        MyBase.New()

        Me.ServerRequestType = spsrtServerRequestType

        Me.RequestID = System.Guid.NewGuid
    End Sub

    ''' <summary>
    ''' As with the POS request, an Integer argument picks the operator-code overload below and a
    ''' Long picks this one.
    ''' </summary>
    Public Sub New(ByVal spsrtServerRequestType As SyncPacketServerRequestType, ByVal lngSaleID As Long)
        MyBase.New()

        Me.ServerRequestType = spsrtServerRequestType

        Me.RequestID = System.Guid.NewGuid

        Me.SaleID = lngSaleID
    End Sub

    Public Sub New(ByVal spsrtServerRequestType As SyncPacketServerRequestType, ByVal intOperatorCode As Integer)
        MyBase.New()

        Me.ServerRequestType = spsrtServerRequestType

        Me.RequestID = System.Guid.NewGuid

        Me.OperatorCode = intOperatorCode
    End Sub

    ' --------------------------------------------------------------------------------------------
    '  Receiving
    ' --------------------------------------------------------------------------------------------

    Public Shared Function Receive(ByVal nsbStream As NetworkStreamBinary) As SyncPacketServerRequest
        Receive = New SyncPacketServerRequest
        Receive.ServerRequestType = nsbStream.ReadByte

        ' The RequestID is read, not generated, so the reply can carry the same value.
        Receive.RequestID = nsbStream.ReadGuid

        ' Ping and unknown subtypes carry no body.
        Select Case Receive.ServerRequestType
            Case SyncPacketServerRequestType.RequestUnloadSale
                Receive.SaleID = nsbStream.ReadLong
            Case SyncPacketServerRequestType.RequestLogOutOperator
                Receive.OperatorCode = nsbStream.ReadInteger
        End Select
    End Function

    ' --------------------------------------------------------------------------------------------
    '  Sending
    ' --------------------------------------------------------------------------------------------

    Protected Overrides Sub SendInternal(ByVal nsbStream As NetworkStreamBinary)
        nsbStream.WriteByte(Me.ServerRequestType)

        nsbStream.WriteGuid(Me.RequestID)

        Select Case Me.ServerRequestType
            Case SyncPacketServerRequestType.Ping
                ' Nothing (Yet)
            Case SyncPacketServerRequestType.RequestUnloadSale
                ' SaleID and OperatorCode are plain values that default to 0. A RequestUnloadSale
                ' built without a sale ID writes 0 here rather than throwing.
                nsbStream.WriteLong(SaleID)
            Case SyncPacketServerRequestType.RequestLogOutOperator
                nsbStream.WriteInteger(OperatorCode)
        End Select
    End Sub

    ' --------------------------------------------------------------------------------------------
    '  Properties
    ' --------------------------------------------------------------------------------------------

    Public Property ServerRequestType As SyncPacketServerRequestType
    Public Property RequestID As System.Guid
    Public Property SaleID As Int64
    Public Property OperatorCode As Int32
End Class
