Imports System.Globalization
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Namespace HardwareInterface.Client
    ''' <summary>
    ''' The connection to the hardware service on this machine, shared by every device of the
    ''' program. Lines of tab-separated fields go each way: the devices' commands out, scale
    ''' readings ("SCALEDATA", name, status, tare, net, price) in. The service's address is
    ''' host:port from the VALTATIA_HARDWARE_INTERFACE environment variable, else localhost:47311.
    ''' </summary>
    Public NotInheritable Class [Interface]
        Friend Const FIELD_SEPARATOR As Char = ControlChars.Tab
        Private Const DEFAULT_ADDRESS As String = "localhost:47311"

        Private Shared ReadOnly ms_objLock As New Object
        ''' <summary>
        ''' Keys are compared case-insensitively, so "Scale1" and "SCALE1" are one device. A second
        ''' GetScale for the same name replaces the earlier object, and only the latest one receives
        ''' readings. Connect sends OPEN again for every entry here.
        ''' </summary>
        Private Shared ReadOnly ms_dicScales As New Dictionary(Of String, Scale)(StringComparer.OrdinalIgnoreCase)
        Private Shared ReadOnly ms_dicScanners As New Dictionary(Of String, Scanner)(StringComparer.OrdinalIgnoreCase)
        ''' <summary>
        ''' Both are replaced on each Connect and read only under ms_objLock. Send needs ms_swWriter
        ''' to be set.
        ''' </summary>
        Private Shared ms_tcClient As TcpClient
        Private Shared ms_swWriter As StreamWriter

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property IsOpen As Boolean
            Get
                SyncLock ms_objLock
                    ' After Send closes a broken connection this returns False. The Dispose of
                    ' Scale and Scanner then skip Release.
                    Return ms_tcClient IsNot Nothing AndAlso ms_tcClient.Connected
                End SyncLock
            End Get
        End Property

        ''' <summary>Connects to the service, opening again there every device that this program holds.</summary>
        Public Shared Sub Connect()
            Dim strAddress As String = If(Environment.GetEnvironmentVariable("VALTATIA_HARDWARE_INTERFACE"), DEFAULT_ADDRESS)
            ' The port is the text after the last colon. For example, "localhost:47311" gives host
            ' "localhost" and port 47311.
            Dim intColon As Integer = strAddress.LastIndexOf(":"c)
            ' The connection is made before the lock is taken, so Send and IsOpen are not held up
            ' while connecting.
            Dim tcClient As New TcpClient()
            tcClient.Connect(strAddress.Substring(0, intColon), Integer.Parse(strAddress.Substring(intColon + 1), CultureInfo.InvariantCulture))
            Dim nsStream As NetworkStream = tcClient.GetStream()
            SyncLock ms_objLock
                ' Any earlier connection is closed. Its reader thread then ends, closing only that
                ' old client.
                ms_tcClient?.Close()
                ms_tcClient = tcClient
                ms_swWriter = New StreamWriter(nsStream, New UTF8Encoding(False)) With {.AutoFlush = True, .NewLine = vbLf}
                ' A new connection starts with no open devices on the service side, so each one
                ' this program still holds is opened again. Enabled scanners are also switched on
                ' again.
                For Each strName As String In ms_dicScales.Keys
                    ms_swWriter.WriteLine(String.Join(FIELD_SEPARATOR, "OPEN", "SCALE", strName))
                Next
                For Each kvScanner In ms_dicScanners
                    ms_swWriter.WriteLine(String.Join(FIELD_SEPARATOR, "OPEN", "SCANNER", kvScanner.Key))
                    If kvScanner.Value.Enabled Then ms_swWriter.WriteLine(String.Join(FIELD_SEPARATOR, "ENABLE", kvScanner.Key))
                Next
            End SyncLock
            ' The reader is given this connection's own client, so when its stream ends it closes
            ' only this connection, not a later one.
            Dim thReader As New Thread(Sub() Receive(tcClient, New StreamReader(nsStream, Encoding.UTF8))) With {.IsBackground = True, .Name = "Hardware interface"}
            thReader.Start()
        End Sub

        Public Shared Function GetScale(strName As String) As Scale
            Dim sScale As New Scale(strName)
            SyncLock ms_objLock
                ' The device is registered before sending. If Send throws because there is no
                ' connection, the device stays registered and the next Connect opens it.
                ms_dicScales(strName) = sScale
            End SyncLock
            Send("OPEN", "SCALE", strName)
            Return sScale
        End Function

        Public Shared Function GetScanner(strName As String) As Scanner
            Dim sScanner As New Scanner(strName)
            SyncLock ms_objLock
                ms_dicScanners(strName) = sScanner
            End SyncLock
            Send("OPEN", "SCANNER", strName)
            Return sScanner
        End Function

        Friend Shared Sub Release(strName As String)
            SyncLock ms_objLock
                ' A name may be removed from both dictionaries, and CLOSE carries only the name,
                ' not the kind of device.
                ms_dicScales.Remove(strName)
                ms_dicScanners.Remove(strName)
            End SyncLock
            Send("CLOSE", strName)
        End Sub

        ''' <summary>Sends one command; a lost connection is closed, for the next Connect to restore.</summary>
        Friend Shared Sub Send(ParamArray astrFields As String())
            SyncLock ms_objLock
                ' Before the first Connect every command fails here.
                If ms_swWriter Is Nothing Then Throw New InvalidOperationException("The hardware interface is not connected.")
                Try
                    ms_swWriter.WriteLine(String.Join(FIELD_SEPARATOR, astrFields))
                Catch ex As IOException
                    ' Closing the client makes IsOpen False, but ms_swWriter stays set until
                    ' Connect replaces it.
                    ms_tcClient.Close()
                    Throw
                End Try
            End SyncLock
        End Sub

        Private Shared Sub Receive(tcClient As TcpClient, srReader As StreamReader)
            Try
                Do
                    Dim strLine As String = srReader.ReadLine()
                    If strLine Is Nothing Then Exit Do
                    Dim astrFields As String() = strLine.Split(FIELD_SEPARATOR)
                    ' Lines with any other first field, or with fewer than six fields, are
                    ' ignored. For example, "SCALEDATA", "S1", "0", "0.5", "1.25", "3.75" gives
                    ' status 0, tare 0.5, net 1.25 and price 3.75 for scale S1.
                    If astrFields(0) = "SCALEDATA" AndAlso astrFields.Length >= 6 Then
                        Dim sScale As Scale = Nothing
                        SyncLock ms_objLock
                            ' The lock covers only the lookup, so handlers of ScaleData run
                            ' without holding it.
                            ms_dicScales.TryGetValue(astrFields(1), sScale)
                        End SyncLock
                        sScale?.OnScaleData(New ScaleDataEventArgs(Integer.Parse(astrFields(2), CultureInfo.InvariantCulture),
                                                                   Decimal.Parse(astrFields(3), CultureInfo.InvariantCulture),
                                                                   Decimal.Parse(astrFields(4), CultureInfo.InvariantCulture),
                                                                   Decimal.Parse(astrFields(5), CultureInfo.InvariantCulture)))
                    End If
                Loop
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is ObjectDisposedException
            End Try
            ' The devices stay registered after the connection ends, ready for the next Connect.
            tcClient.Close()
        End Sub
    End Class
End Namespace
