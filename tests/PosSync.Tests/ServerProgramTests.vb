Imports System.Diagnostics
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' The server's start as the README gives it: the console program under Mono on a given port.
''' </summary>
Public Class ServerProgramTests
    <Fact>
    Public Sub ProgramServesTillsOnTheGivenPort()
        ' Port 0 lets the OS pick a free port; it is released so the server can bind it.
        Dim tlProbe As New TcpListener(IPAddress.Loopback, 0)
        tlProbe.Start()
        Dim intPort As Integer = CType(tlProbe.LocalEndpoint, IPEndPoint).Port
        tlProbe.Stop()

        Dim strExe As String = IO.Path.Combine(IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location), "ValtatiaPosSyncServer.exe")
        ' Output is redirected so the test can wait for the listening line before connecting.
        Using pServer As Process = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" {1}", strExe, intPort)) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Try
                ' The program says it listens once PosSyncServer has started.
                Assert.Contains("listening on port " & intPort, pServer.StandardOutput.ReadLine())
                Using pscT1 As New PosSyncClient("127.0.0.1", intPort), pscT2 As New PosSyncClient("127.0.0.1", intPort)
                    pscT1.Connect("T1", New Version(1, 0, 0, 0))
                    pscT2.Connect("T2", New Version(1, 0, 0, 0))
                    ' T1 reports operator 1 on sale 42; T2's status list must then hold exactly
                    ' that entry, showing both tills reach the same server.
                    pscT1.NotifyOperatorUpdated(1, "T1", 42, 1.5D, False)
                    Assert.Equal(42L, pscT2.RequestOperatorStatuses().Single().SaleID)
                End Using
            Finally
                ' Killing in Finally stops a failed assertion from leaving the server running.
                pServer.Kill()
            End Try
        End Using
    End Sub
End Class
