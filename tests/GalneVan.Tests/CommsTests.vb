Imports System.IO.Pipes
Imports GalneVan

''' <summary>The till's byte links: the packets that tills send each other and the pipe to the scale module.</summary>
Public Class CommsTests

    <Fact>
    Public Sub NullableBooleanWrittenAbsentReadsBackAsNoValue()
        Using pcdOut As New PosCommsData()
            ' Writes Nothing and then True. Reading back in the same order must give Nothing, not
            ' False, and then True.
            pcdOut.WriteBooleanNullable(Nothing)
            pcdOut.WriteBooleanNullable(True)
            Using pcdIn As New PosCommsData(pcdOut.GetPacket())
                Assert.Null(pcdIn.ReadBooleanNullable())
                Assert.True(pcdIn.ReadBooleanNullable())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub PipeReadAfterTheServerClosesTimesOut()
        Dim strName = "galnevan-tests-" & Guid.NewGuid().ToString("N")
        ' A GUID in the pipe name keeps concurrent runs from meeting each other's server.
        Using npssServer As New NamedPipeServerStream(strName, PipeDirection.InOut, 1, PipeTransmissionMode.Byte, PipeOptions.Asynchronous),
              npcClient As New NamedPipeClient(strName),
              mreGone As New Threading.ManualResetEvent(False)
            AddHandler npcClient.Disconnected, Sub() mreGone.Set()
            ' The accept is started before the client connects, so both ends meet without
            ' blocking.
            Dim tAccept = npssServer.WaitForConnectionAsync()
            npcClient.Connect(5000)
            tAccept.Wait()
            ' When the server drops the link, the client's Disconnected event must fire. A later
            ' read with a 100 ms limit must then throw TimeoutException instead of hanging or
            ' returning.
            npssServer.Disconnect()
            Assert.True(mreGone.WaitOne(5000))
            Assert.Throws(Of TimeoutException)(Sub() npcClient.ReadByte(100))
        End Using
    End Sub

End Class
