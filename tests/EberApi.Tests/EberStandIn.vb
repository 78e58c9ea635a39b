Imports System.Diagnostics
Imports System.Net
Imports System.Net.Sockets
Imports Valtatia.EberApi

''' <summary>
''' Starts stubs/Eber on a free local port for the tests of a class, and points EberIntegration at it.
''' </summary>
Public Class EberStandIn
    Implements IDisposable

    Private ReadOnly m_objProcess As Process

    Public Sub New()
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim intPort As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()

        Dim strExe As String = IO.Path.Combine(IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location), "EberStub.exe")
        m_objProcess = New Process With {.StartInfo = New ProcessStartInfo("mono", $"""{strExe}"" {intPort}") With {
            .UseShellExecute = False, .RedirectStandardOutput = True}}
        ' The stand-in prints one line a request; the first says that it is listening.
        Dim started As New Threading.ManualResetEventSlim()
        AddHandler m_objProcess.OutputDataReceived, Sub(sender, e) started.Set()
        m_objProcess.Start()
        m_objProcess.BeginOutputReadLine()
        If Not started.Wait(30000) Then Throw New TimeoutException("The Eber stand-in did not start.")

        EberIntegration.BaseUrl = $"http://127.0.0.1:{intPort}"
        EberIntegration.ApiKey = "test-key"
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_objProcess.Kill()
        m_objProcess.Dispose()
    End Sub

End Class
