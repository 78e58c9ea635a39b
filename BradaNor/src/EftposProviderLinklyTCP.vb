Imports System.Globalization
Imports System.IO
Imports System.Net.Sockets

''' <summary>
''' Drives the card terminal through the Linkly client on this machine, over TCP (stubs/Linkly
''' stands in for the client here). One connection per operation; the client's lines are read on a
''' background thread and handled on the UI thread.
''' </summary>
Public Class EftposProviderLinklyTCP
    Inherits clsEftposProviderBase

    Private Const TAG As String = "EftposProviderLinklyTCP"

    ''' <summary>Where the Linkly client listens, as host:port: LINKLY_CLIENT_ADDRESS when it is set, else port 2011 on this machine.</summary>
    Public Shared Property ClientAddress As String = If(Environment.GetEnvironmentVariable("LINKLY_CLIENT_ADDRESS"), "localhost:2011")

    ''' <summary>
    ''' Connection for the operation in progress. Send opens it on the first request and Disconnect
    ''' closes it and sets it to Nothing, so a non-Nothing value means an operation is still open.
    ''' </summary>
    Private m_tcClient As TcpClient
    Private m_swOut As StreamWriter
    Private m_strLastRef As String
    ''' <summary>
    ''' True only from StartRecovery until the next sale, refund or settlement starts; Receive
    ''' checks a RESULT against m_strLastRef only while it is set.
    ''' </summary>
    Private m_blnRecovering As Boolean

    Private Sub Send(ParamArray astrFields() As String)
        ' Each field is percent-escaped before joining, so a '|' inside a field goes out as %7C
        ' and cannot split the line; the fields PURCHASE, 12.5, 0 and AB become
        ' PURCHASE|12.5|0|AB.
        Dim strLine As String = String.Join("|", astrFields.Select(Function(f) Uri.EscapeDataString(f)))
        Log.LogDebug(TAG, "Send " & strLine)
        If m_tcClient Is Nothing Then
            ' localhost:2011 splits into host localhost and port 2011; a value with no colon or
            ' with a non-numeric port throws here.
            Dim astrAddress() As String = ClientAddress.Split(":"c)
            m_tcClient = New TcpClient(astrAddress(0), Integer.Parse(astrAddress(1)))
            m_swOut = New StreamWriter(m_tcClient.GetStream()) With {.AutoFlush = True}
            ' Captured on the calling thread, the UI thread when called from the dialog handlers;
            ' the reader posts each line through it so Receive and every dialog update run on that
            ' thread.
            Dim scUI As Threading.SynchronizationContext = Threading.SynchronizationContext.Current
            Dim srIn As New StreamReader(m_tcClient.GetStream())
            ' Reads until ReadLine returns Nothing at end of stream. When Disconnect closes the
            ' client, the blocked read throws one of the two caught exceptions, which ends the
            ' thread quietly.
            Dim thr As New Threading.Thread(Sub()
                                                Try
                                                    Dim strIn As String = srIn.ReadLine()
                                                    Do While strIn IsNot Nothing
                                                        ' Split first and unescape after, the reverse of
                                                        ' Send, so escaped separators survive:
                                                        ' DISPLAY|Insert%20card gives DISPLAY and Insert
                                                        ' card.
                                                        Dim astr() As String = strIn.Split("|"c).Select(AddressOf Uri.UnescapeDataString).ToArray()
                                                        scUI.Post(Sub(o) Receive(astr), Nothing)
                                                        strIn = srIn.ReadLine()
                                                    Loop
                                                Catch ex As IOException
                                                Catch ex As ObjectDisposedException
                                                End Try
                                            End Sub) With {.IsBackground = True}
            thr.Start()
        End If
        m_swOut.WriteLine(strLine)
    End Sub

    ''' <summary>
    ''' Lines are DISPLAY|text, RECEIPT|kind|text or
    ''' RESULT|type|ok|text|reference|auth|amount|cashout; any other first field is ignored.
    ''' </summary>
    Private Sub Receive(astr() As String)
        Log.LogDebug(TAG, "Receive " & String.Join("|", astr))
        Select Case astr(0)
            Case "DISPLAY"
                ReportDisplay(astr(1))
            Case "RECEIPT"
                ReportReceipt(If(astr(1) = "S", ReceiptType.Settlement, If(astr(1) = "M", ReceiptType.MerchantCopy, ReceiptType.CustomerCopy)), astr(2))
            Case "RESULT"
                ' A result ends the operation, so the connection is closed first and the next
                ' request opens a new one.
                Disconnect()
                Dim intType As TransactionType = If(astr(1) = "SETTLEMENT", TransactionType.Settlement, If(astr(1) = "REFUND", TransactionType.Refund, TransactionType.Sale))
                ' While recovering, an empty reference means there was nothing to recover and its
                ' text becomes the error, and a reference equal to m_strLastRef means the till
                ' already holds that transaction. Only a different reference completes: with last
                ' reference AB12, a RESULT carrying AB12 gives the error.
                If m_blnRecovering AndAlso (astr(4) = "" OrElse astr(4) = m_strLastRef) Then
                    ReportError(If(astr(4) = "", astr(3), "Last transaction already processed."))
                Else
                    ' Success is the field value 1; amounts use the invariant culture, as the
                    ' requests do, so 12.50 parses the same under any regional setting.
                    ReportComplete(intType, astr(2) = "1", astr(3), Decimal.Parse(astr(6), CultureInfo.InvariantCulture), Decimal.Parse(astr(7), CultureInfo.InvariantCulture), astr(4), astr(5))
                End If
        End Select
    End Sub

    Private Sub Disconnect()
        If m_tcClient IsNot Nothing Then m_tcClient.Close()
        m_tcClient = Nothing
    End Sub

    ''' <summary>Runs a request; a client that can't be reached ends the operation with an error.</summary>
    Private Sub Request(ParamArray astrFields() As String)
        Try
            Send(astrFields)
        Catch ex As Exception When TypeOf ex Is SocketException OrElse TypeOf ex Is IOException
            Log.LogError(TAG, "Linkly client not reachable at " & ClientAddress, ex)
            Disconnect()
            ReportError("EFTPOS client not reachable: " & ex.Message)
        End Try
    End Sub

    Friend Overrides Sub StartTransaction(intType As TransactionType, decAmount As Decimal, decCashOut As Decimal, blnIsMoto As Boolean)
        m_blnRecovering = False
        ' Clearing the recovery flag first makes the answer be reported as a normal completion. A
        ' refund sends only the amount; a purchase also sends the cash out.
        If intType = TransactionType.Refund Then
            Request("REFUND", decAmount.ToString(CultureInfo.InvariantCulture), GenerateUnique())
        Else
            Request("PURCHASE", decAmount.ToString(CultureInfo.InvariantCulture), decCashOut.ToString(CultureInfo.InvariantCulture), GenerateUnique())
        End If
    End Sub

    Friend Overrides Sub StartSettlement()
        m_blnRecovering = False
        Request("SETTLE")
    End Sub

    Friend Overrides Sub StartRecovery(strLastTransactionRef As String)
        m_blnRecovering = True
        m_strLastRef = strLastTransactionRef
        Request("LAST")
    End Sub

    Friend Overrides Sub CancelTransaction()
        ' Sent only while a connection is open; without one there is nothing running, and no
        ' connection is opened just to cancel.
        If m_tcClient IsNot Nothing Then Request("CANCEL")
    End Sub

    Public Overrides Sub ShowControlPanel(owner As IWin32Window)
        MessageBox.Show(owner, "The terminal is set up in the Linkly client at " & ClientAddress & ".", "Linkly", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Public Overrides Sub Dispose()
        Disconnect()
    End Sub
End Class
