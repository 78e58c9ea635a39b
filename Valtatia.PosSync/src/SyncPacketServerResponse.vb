''' <summary>
''' Carries the server's reply to a request, tied to it by RequestID. On the wire it is one type
''' byte, the Guid, and then a tail that depends on the type. OperatorLogOnOkay adds a presence flag
''' and an optional Long sale ID. OperatorStatuses adds an Integer count followed by each status,
''' and other types add nothing. Receive and SendInternal must mirror each other field by field, and
''' the constructors set which payload is filled.
''' </summary>
Friend Class SyncPacketServerResponse
    Inherits SyncPacket

#Region " Properties "

    Public Property ServerResponseType As SyncPacketServerResponseType
    Public Property RequestID As Guid
    Public Property SaleID As Long?
    Public Property OperatorStatuses As List(Of OperatorStatus)
#End Region

    Private Sub New()
    End Sub

    Public Sub New(spsrtServerResponseType As SyncPacketServerResponseType, gRequestID As Guid)
        Me.ServerResponseType = spsrtServerResponseType
        Me.RequestID = gRequestID
    End Sub

    Public Sub New(spsrtServerResponseType As SyncPacketServerResponseType, gRequestID As Guid, lngSaleID As Long?)
        Me.ServerResponseType = spsrtServerResponseType
        Me.RequestID = gRequestID
        Me.SaleID = lngSaleID
    End Sub

    Public Sub New(spsrtServerResponseType As SyncPacketServerResponseType, gRequestID As Guid, lstOperatorStatuses As List(Of OperatorStatus))
        Me.ServerResponseType = spsrtServerResponseType
        Me.RequestID = gRequestID
        Me.OperatorStatuses = lstOperatorStatuses
    End Sub

    ''' <summary>
    ''' Builds through the private parameterless constructor and fills fields in the same order
    ''' SendInternal writes them.
    ''' </summary>
    Public Shared Function Receive(nsbStream As NetworkStreamBinary) As SyncPacketServerResponse
        Dim spsrToReturn As New SyncPacketServerResponse
        spsrToReturn.ServerResponseType = CType(nsbStream.ReadByte, SyncPacketServerResponseType)
        spsrToReturn.RequestID = nsbStream.ReadGuid

        Select Case spsrToReturn.ServerResponseType
            Case SyncPacketServerResponseType.OperatorLogOnOkay
                If nsbStream.ReadBoolean Then
                    spsrToReturn.SaleID = nsbStream.ReadLong
                Else
                    spsrToReturn.SaleID = Nothing
                End If

            Case SyncPacketServerResponseType.OperatorStatuses
                ' A count of 0 still produces an empty list rather than Nothing.
                Dim lngNumStatuses As Integer = nsbStream.ReadInteger

                spsrToReturn.OperatorStatuses = New List(Of OperatorStatus)
                For intI As Integer = 0 To lngNumStatuses - 1
                    spsrToReturn.OperatorStatuses.Add(OperatorStatus.Read(nsbStream))
                Next intI

        End Select

        Return spsrToReturn
    End Function

    Protected Overrides Sub SendInternal(nsbStream As NetworkStreamBinary)
        nsbStream.WriteByte(CByte(Me.ServerResponseType))
        nsbStream.WriteGuid(Me.RequestID)

        Select Case Me.ServerResponseType
            Case SyncPacketServerResponseType.OperatorLogOnOkay
                ' For example, a SaleID of 42 writes True followed by an 8-byte Long, while
                ' Nothing writes just False.
                nsbStream.WriteBoolean(Me.SaleID.HasValue)
                If Me.SaleID.HasValue Then nsbStream.WriteLong(Me.SaleID.Value)

            Case SyncPacketServerResponseType.OperatorStatuses
                ' Requires OperatorStatuses to be set, which only the list constructor or Receive
                ' does.
                nsbStream.WriteInteger(Me.OperatorStatuses.Count)
                For Each osItem As OperatorStatus In Me.OperatorStatuses
                    osItem.Write(nsbStream)
                Next

        End Select
    End Sub

End Class
