' Stand-in for SQL Server: the console program. Listens for TDS on 127.0.0.1:<port>, one thread and
' one SQLite session per connection, and answers SQL Browser requests (UDP 1434) for the named
' instances given on the command line, so "(local)\NAME" data sources reach this port.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

''' <summary>
''' Parses --port, --data, --instance and --browser-port pairs, opens a loopback TCP listener that
''' hands each accepted client to its own background TdsSession thread, and, when instances are
''' named, starts a UDP thread that answers browser lookups with that listener's port; Main then
''' blocks forever.
''' </summary>
Public Module Program
    Public Function Main(args As String()) As Integer
        Dim port = 1433, dataDir = "data", browserPort = 1434
        Dim instances As New List(Of String)
        For i = 0 To args.Length - 2 Step 2
            Select Case args(i)
                Case "--port" : port = CInt(args(i + 1))
                Case "--data" : dataDir = args(i + 1)
                Case "--instance" : instances.Add(args(i + 1))
                Case "--browser-port" : browserPort = CInt(args(i + 1))
                Case Else : Console.Error.WriteLine("usage: SqlServer.exe --port N --data DIR [--instance NAME]... [--browser-port 1434]") : Return 2
            End Select
        Next
        Dim actual = Start(port, dataDir, instances, browserPort)
        Console.WriteLine("SqlServer stand-in listening on 127.0.0.1:" & actual & ", data in " & IO.Path.GetFullPath(dataDir))
        Thread.Sleep(Timeout.Infinite)
        Return 0
    End Function

    ''' <summary>Starts listening (port 0 takes a free one) and returns the port.</summary>
    Public Function Start(port As Integer, dataDir As String, instances As IList(Of String), browserPort As Integer) As Integer
        IO.Directory.CreateDirectory(dataDir)
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Dim actual = CType(listener.LocalEndpoint, IPEndPoint).Port
        If instances.Count > 0 Then StartBrowser(browserPort, instances, actual)
        Dim th As New Thread(
            Sub()
                Do
                    Dim client = listener.AcceptTcpClient()
                    client.NoDelay = True
                    Dim session As New TdsSession(client, dataDir)
                    Dim worker As New Thread(AddressOf session.Run) With {.IsBackground = True}
                    worker.Start()
                Loop
            End Sub) With {.IsBackground = True}
        th.Start()
        Return actual
    End Function

    ''' <summary>SSRP: 0x03 (all instances) or 0x04 + name; the answer lists "tcp;port" per instance.</summary>
    Private Sub StartBrowser(browserPort As Integer, instances As IList(Of String), port As Integer)
        Dim udp As UdpClient
        Try
            udp = New UdpClient(New IPEndPoint(IPAddress.Loopback, browserPort))
        Catch ex As SocketException
            Console.Error.WriteLine("SQL Browser port " & browserPort & " is taken; named instances will not resolve.")
            Return
        End Try
        Dim th As New Thread(
            Sub()
                Do
                    Dim from As New IPEndPoint(IPAddress.Any, 0)
                    Dim req = udp.Receive(from)
                    If req.Length = 0 Then Continue Do
                    Dim asked = If(req(0) = 4, Encoding.ASCII.GetString(req, 1, req.Length - 1).TrimEnd(ChrW(0)), Nothing)
                    Dim sb As New StringBuilder()
                    For Each name In instances
                        If asked Is Nothing OrElse String.Equals(asked, name, StringComparison.OrdinalIgnoreCase) Then
                            ' Every instance reports the fixed version 11.0.2100.60 here, unlike a
                            ' real SQL Browser, which reports each instance's own version.
                            sb.Append("ServerName;" & Dns.GetHostName() & ";InstanceName;" & name & ";IsClustered;No;Version;11.0.2100.60;tcp;" & port & ";;")
                        End If
                    Next
                    If sb.Length = 0 Then Continue Do
                    Dim body = Encoding.ASCII.GetBytes(sb.ToString())
                    Dim resp(body.Length + 2) As Byte
                    resp(0) = 5 : resp(1) = CByte(body.Length And &HFF) : resp(2) = CByte(body.Length >> 8)
                    Array.Copy(body, 0, resp, 3, body.Length)
                    udp.Send(resp, resp.Length, from)
                Loop
            End Sub) With {.IsBackground = True}
        th.Start()
    End Sub
End Module
