Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' Starts stubs/LoyaltyApp on a free local port and points LoyaltyApiProduction at it through LOYALTYAPP_BASE_URI.
''' </summary>
Public Class StandIn
    Implements IDisposable

    Public Const Email As String = "merchant@example.com", Password As String = "secret", Pin As String = "1234"
    Public ReadOnly BaseUri As String
    Private ReadOnly m_pProcess As Process

    Public Sub New()
        Dim tlFree As New TcpListener(IPAddress.Loopback, 0)
        tlFree.Start()
        Dim intPort As Integer = CType(tlFree.LocalEndpoint, IPEndPoint).Port
        tlFree.Stop()

        Dim strExe As String = IO.Path.Combine(IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location), "LoyaltyApp.exe")
        m_pProcess = Process.Start(New ProcessStartInfo("mono", $"""{strExe}"" {intPort} {Email} {Password} {Pin} 100000 100") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        BaseUri = $"http://127.0.0.1:{intPort}/"
        Environment.SetEnvironmentVariable("LOYALTYAPP_BASE_URI", BaseUri)
        ' The stand-in prints one line once it listens.
        m_pProcess.StandardOutput.ReadLine()
    End Sub

    ''' <summary>A customer scans the order's QR code in the app, which accepts the order.</summary>
    Public Sub Scan(strToken As String)
        Using wcClient As New WebClient
            wcClient.UploadString(BaseUri & "customer/scan", "{""token"":""" & strToken & """}")
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not m_pProcess.HasExited Then m_pProcess.Kill()
        m_pProcess.Dispose()
    End Sub
End Class
