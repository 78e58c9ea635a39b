''' <summary>
''' A reply from a POS client to a server request. It carries only a response subtype and the
''' RequestID of the request it answers.
''' </summary>
Friend Class SyncPacketPosResponse
    Inherits SyncPacket

    Private Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal spprtPosResponseType As SyncPacketPosResponseType, ByVal gRequestID As System.Guid)
        MyBase.New()

        Me.PosResponseType = spprtPosResponseType
        ' The RequestID is copied from the request being answered rather than generated, which is
        ' how the two are paired.
        Me.RequestID = gRequestID
    End Sub

    ' --------------------------------------------------------------------------------------------
    '  Receiving
    ' --------------------------------------------------------------------------------------------

    Public Shared Function Receive(ByVal nsbStream As NetworkStreamBinary) As SyncPacketPosResponse
        Receive = New SyncPacketPosResponse
        ' The body is only the subtype byte and the echoed 16-byte GUID.
        Receive.PosResponseType = nsbStream.ReadByte
        Receive.RequestID = nsbStream.ReadGuid
    End Function

    ' --------------------------------------------------------------------------------------------
    '  Sending
    ' --------------------------------------------------------------------------------------------

    Protected Overrides Sub SendInternal(ByVal nsbStream As NetworkStreamBinary)
        nsbStream.WriteByte(Me.PosResponseType)
        nsbStream.WriteGuid(Me.RequestID)
    End Sub

    ' --------------------------------------------------------------------------------------------
    '  Properties
    ' --------------------------------------------------------------------------------------------

    Public Property PosResponseType As SyncPacketPosResponseType
    Public Property RequestID As System.Guid
End Class
