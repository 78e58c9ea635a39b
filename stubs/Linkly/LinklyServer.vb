' Stand-in for the Linkly client (the program on the till's machine that the POS reaches over TCP
' and that drives the card terminal); it can't be had here. It listens on 127.0.0.1 and serves the
' stand-in card terminal of stubs/Tyro. One request a line, fields split by "|", text fields
' URI-escaped, amounts in invariant culture:
'   PURCHASE|amount|cashout|ref   REFUND|amount|ref   SETTLE   LAST   CANCEL
' and, back, any number of DISPLAY|text and RECEIPT|M or C or S|text, then
'   RESULT|PURCHASE or REFUND or SETTLEMENT|1 or 0|text|ref|auth|amount|cashout
' Run: mono Linkly.exe [port]  (port 2011 unless given).
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Net.Sockets

Public Class LinklyServer
    Private ReadOnly m_tlListener As TcpListener
    Private ReadOnly m_objTerminal As New Tyro.Terminal
    Private m_swClient As StreamWriter
    Private m_blnSettling As Boolean

    Public Sub New(intPort As Integer)
        m_tlListener = New TcpListener(IPAddress.Loopback, intPort)
        m_tlListener.Start()
        AddHandler m_objTerminal.Display, Sub(t) Send("DISPLAY", t)
        AddHandler m_objTerminal.Receipt, Sub(m, t) Send("RECEIPT", If(m_blnSettling, "S", If(m, "M", "C")), t)
        AddHandler m_objTerminal.Completed, Sub(r) Send("RESULT", r.Kind, If(r.Approved, "1", "0"), r.Text, r.Reference, r.AuthCode,
                                                      r.Amount.ToString(CultureInfo.InvariantCulture), r.CashOut.ToString(CultureInfo.InvariantCulture))
        Dim thr As New Threading.Thread(AddressOf Serve) With {.IsBackground = True}
        thr.Start()
    End Sub

    Public ReadOnly Property Port As Integer
        Get
            Return CType(m_tlListener.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    Private Sub Serve()
        Do
            Using tcClient As TcpClient = m_tlListener.AcceptTcpClient(), srIn As New StreamReader(tcClient.GetStream())
                SyncLock Me
                    m_swClient = New StreamWriter(tcClient.GetStream()) With {.AutoFlush = True}
                End SyncLock
                Dim strLine As String = srIn.ReadLine()
                Do While strLine IsNot Nothing
                    Dim astr() As String = strLine.Split("|"c).Select(AddressOf Uri.UnescapeDataString).ToArray()
                    If astr(0) <> "CANCEL" Then m_blnSettling = astr(0) = "SETTLE"
                    Select Case astr(0)
                        Case "PURCHASE" : m_objTerminal.Purchase(Dec(astr(1)), Dec(astr(2)), astr(3))
                        Case "REFUND" : m_objTerminal.Refund(Dec(astr(1)), astr(2))
                        Case "SETTLE" : m_objTerminal.Settle()
                        Case "LAST" : m_objTerminal.RecoverLast()
                        Case "CANCEL" : m_objTerminal.Cancel()
                    End Select
                    strLine = srIn.ReadLine()
                Loop
            End Using
        Loop
    End Sub

    Private Shared Function Dec(str As String) As Decimal
        Return Decimal.Parse(str, CultureInfo.InvariantCulture)
    End Function

    Private Sub Send(ParamArray astrFields() As String)
        SyncLock Me
            Try
                m_swClient?.WriteLine(String.Join("|", astrFields.Select(Function(f) Uri.EscapeDataString(If(f, "")))))
            Catch ex As IOException
            Catch ex As ObjectDisposedException
                ' The till went away (a power failure): the terminal still finishes, and LAST answers it later.
            End Try
        End SyncLock
    End Sub
End Class

Public Module Program
    Public Sub Main(astrArgs() As String)
        Dim objServer As New LinklyServer(If(astrArgs.Length > 0, Integer.Parse(astrArgs(0)), 2011))
        Console.WriteLine("Linkly client stand-in listening on 127.0.0.1:" & objServer.Port)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Module
