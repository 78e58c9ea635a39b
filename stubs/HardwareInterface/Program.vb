' Stand-in for the hardware service on a till (the far side of Valtatia.HardwareInterface.Client):
' it holds the scales and scanners that clients open, and its console plays the scales.
'   weight <scale> <kg>   reports a gross weight: net = kg - tare, price = net * price per kg
'   offline <scale>       reports the scale as offline (status 1)
'   list                  shows the devices that clients hold
' Usage: mono HardwareInterface.exe [port]   (default 47311, on this machine only)
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Module Program
    Private Class ScaleState
        Public Tare As Decimal
        Public PricePerKg As Decimal
        Public Text As String = ""
    End Class

    Private Class Connection
        Public Writer As StreamWriter
        Public ReadOnly Scales As New Dictionary(Of String, ScaleState)(StringComparer.OrdinalIgnoreCase)
        Public ReadOnly Scanners As New Dictionary(Of String, Boolean)(StringComparer.OrdinalIgnoreCase)
    End Class

    Private ReadOnly ms_lstConnections As New List(Of Connection)

    Sub Main(astrArgs As String())
        Dim intPort As Integer = If(astrArgs.Length > 0, Integer.Parse(astrArgs(0)), 47311)
        Dim tlListener As New TcpListener(IPAddress.Loopback, intPort)
        tlListener.Start()
        Console.WriteLine($"Hardware interface stand-in listening on port {intPort}")
        Dim thAccept As New Thread(Sub()
                                       Do
                                           Dim tcClient As TcpClient = tlListener.AcceptTcpClient()
                                           Dim thClient As New Thread(Sub() Serve(tcClient)) With {.IsBackground = True}
                                           thClient.Start()
                                       Loop
                                   End Sub) With {.IsBackground = True}
        thAccept.Start()

        Do
            Dim strLine As String = Console.ReadLine()
            If strLine Is Nothing Then Exit Do
            Dim astrWords As String() = strLine.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
            If astrWords.Length = 0 Then Continue Do
            Select Case astrWords(0).ToLowerInvariant()
                Case "weight"
                    If astrWords.Length = 3 Then ReportWeight(astrWords(1), 0, Decimal.Parse(astrWords(2), CultureInfo.InvariantCulture))
                Case "offline"
                    If astrWords.Length = 2 Then ReportWeight(astrWords(1), 1, 0D)
                Case "list"
                    SyncLock ms_lstConnections
                        For Each cConnection In ms_lstConnections
                            For Each kvScale In cConnection.Scales
                                Console.WriteLine($"scale {kvScale.Key}: tare {kvScale.Value.Tare} kg, {kvScale.Value.PricePerKg}/kg, '{kvScale.Value.Text}'")
                            Next
                            For Each kvScanner In cConnection.Scanners
                                Console.WriteLine($"scanner {kvScanner.Key}: {If(kvScanner.Value, "enabled", "disabled")}")
                            Next
                        Next
                    End SyncLock
                Case Else
                    Console.WriteLine("Commands: weight <scale> <kg>, offline <scale>, list")
            End Select
        Loop
    End Sub

    Private Sub ReportWeight(strScale As String, intStatus As Integer, decGrossKg As Decimal)
        SyncLock ms_lstConnections
            For Each cConnection In ms_lstConnections
                Dim ssScale As ScaleState = Nothing
                If Not cConnection.Scales.TryGetValue(strScale, ssScale) Then Continue For
                Dim decNet As Decimal = If(intStatus = 0, decGrossKg - ssScale.Tare, 0D)
                Dim decPrice As Decimal = Math.Round(decNet * ssScale.PricePerKg, 2, MidpointRounding.AwayFromZero)
                cConnection.Writer.WriteLine(String.Join(vbTab, "SCALEDATA", strScale, intStatus.ToString(CultureInfo.InvariantCulture),
                                                         ssScale.Tare.ToString(CultureInfo.InvariantCulture), decNet.ToString(CultureInfo.InvariantCulture),
                                                         decPrice.ToString(CultureInfo.InvariantCulture)))
            Next
        End SyncLock
    End Sub

    Private Sub Serve(tcClient As TcpClient)
        Dim cConnection As New Connection With {.Writer = New StreamWriter(tcClient.GetStream(), New UTF8Encoding(False)) With {.AutoFlush = True, .NewLine = vbLf}}
        SyncLock ms_lstConnections
            ms_lstConnections.Add(cConnection)
        End SyncLock
        Try
            Using srReader As New StreamReader(tcClient.GetStream(), Encoding.UTF8)
                Do
                    Dim strLine As String = srReader.ReadLine()
                    If strLine Is Nothing Then Exit Do
                    Dim astrFields As String() = strLine.Split(ControlChars.Tab)
                    SyncLock ms_lstConnections
                        Select Case astrFields(0)
                            Case "OPEN"
                                If astrFields(1) = "SCALE" Then cConnection.Scales(astrFields(2)) = New ScaleState Else cConnection.Scanners(astrFields(2)) = False
                            Case "CLOSE"
                                cConnection.Scales.Remove(astrFields(1))
                                cConnection.Scanners.Remove(astrFields(1))
                            Case "ENABLE", "DISABLE"
                                If cConnection.Scanners.ContainsKey(astrFields(1)) Then cConnection.Scanners(astrFields(1)) = (astrFields(0) = "ENABLE")
                            Case "SETSCALE"
                                Dim ssScale As ScaleState = Nothing
                                If cConnection.Scales.TryGetValue(astrFields(1), ssScale) Then
                                    ssScale.Tare = Decimal.Parse(astrFields(2), CultureInfo.InvariantCulture)
                                    ssScale.PricePerKg = Decimal.Parse(astrFields(3), CultureInfo.InvariantCulture)
                                    ssScale.Text = astrFields(4)
                                End If
                        End Select
                    End SyncLock
                    Console.WriteLine("< " & strLine.Replace(ControlChars.Tab, " "c))
                Loop
            End Using
        Catch ex As IOException
        Finally
            SyncLock ms_lstConnections
                ms_lstConnections.Remove(cConnection)
            End SyncLock
            tcClient.Close()
        End Try
    End Sub
End Module
