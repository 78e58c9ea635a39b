''' <summary>
''' A packet on the wire is one type byte followed by a body, which each subclass writes in
''' SendInternal and reads back in its shared Receive. Parse wraps the bytes in a MemoryStream and
''' dispatches on the type byte. Compile does the reverse, choosing the type byte from the runtime
''' class.
''' </summary>
Friend MustInherit Class SyncPacket
    Public Shared Function Parse(ByVal abytData As Byte()) As SyncPacket
        Using msStream As New System.IO.MemoryStream(abytData)
            Dim nsbStream As New NetworkStreamBinary(msStream)

            ' Get packet type
            Dim sptType As SyncPacketType = nsbStream.ReadByte

            ' Find packet type
            Select Case sptType
                Case SyncPacketType.PosRequest
                    Parse = SyncPacketPosRequest.Receive(nsbStream)
                Case SyncPacketType.ServerResponse
                    Parse = SyncPacketServerResponse.Receive(nsbStream)
                Case SyncPacketType.ServerRequest
                    Parse = SyncPacketServerRequest.Receive(nsbStream)
                Case SyncPacketType.PosResponse
                    Parse = SyncPacketPosResponse.Receive(nsbStream)
                Case SyncPacketType.ServerBroadcast
                    Parse = SyncPacketServerBroadcast.Receive(nsbStream)
                Case Else
                    ' An unknown type byte yields Nothing rather than an exception, so callers
                    ' must check for it. A known type with too few bytes still throws
                    ' EndOfStreamException.
                    Parse = Nothing
            End Select
        End Using
    End Function

    Public Function Compile() As Byte()
        Using msStream As New System.IO.MemoryStream
            Dim nsbStream As New NetworkStreamBinary(msStream)

            If TypeOf Me Is SyncPacketPosRequest Then
                nsbStream.WriteByte(SyncPacketType.PosRequest)
            ElseIf TypeOf Me Is SyncPacketServerResponse Then
                nsbStream.WriteByte(SyncPacketType.ServerResponse)
            ElseIf TypeOf Me Is SyncPacketServerRequest Then
                nsbStream.WriteByte(SyncPacketType.ServerRequest)
            ElseIf TypeOf Me Is SyncPacketPosResponse Then
                nsbStream.WriteByte(SyncPacketType.PosResponse)
            ElseIf TypeOf Me Is SyncPacketServerBroadcast Then
                nsbStream.WriteByte(SyncPacketType.ServerBroadcast)
            Else
                Throw New System.NotSupportedException
            End If

            ' The subclass appends its body after the type byte, and that layout must match what
            ' its own Receive reads back.
            Call SendInternal(nsbStream)

            Compile = msStream.ToArray
        End Using
    End Function

    Protected MustOverride Sub SendInternal(ByVal nsbStream As NetworkStreamBinary)
End Class
