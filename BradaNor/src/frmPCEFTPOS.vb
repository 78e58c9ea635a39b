' Drives an EFTPOS control (axCsdEft) from a form and turns its callbacks into this class's own
' events. The public methods reset per-transaction state, raise TransactionBegin, set the
' control's properties and start the operation; the outcome arrives later through the matching
' axCsdEft handler. State carries across that round trip in fields: BeginSale and BeginRefund
' store the requested amounts that TransactionEvent reports back, PrintReceiptEvent keeps the
' pending receipt type and the last receipt text, and CheckPowerFail keeps the reference that
' GetLastTransactionEvent compares. Power-fail recovery is a chain: CheckPowerFail, then
' GetLastTransactionEvent, then a queued DoGetLastReceipt, then GetLastReceiptEvent. Surcharges
' are read from purchase analysis data by the nested PadTag parser.
Imports Valtatia.Logging

Friend Class frmPCEFTPOS

    ''' <summary>
    ''' One tag/value record parsed from a PAD string, which is a three-digit body length, then
    ''' records of a three-character tag, a three-digit value length and the value. Example:
    ''' "010SUR0040150" has body "SUR0040150", which gives Tag "SUR" and Value "0150".
    ''' </summary>
    Private Structure PadTag
        Public ReadOnly Tag As String
        Public ReadOnly Value As String
        Private Sub New(strTag As String, strValue As String)
            Tag = strTag
            Value = strValue
        End Sub
        ''' <summary>
        ''' Parsing stops quietly at the first truncated or non-numeric record and keeps the records
        ''' read before it. Characters past the declared body length are ignored, and input shorter
        ''' than three characters gives an empty list.
        ''' </summary>
        Public Shared Function Load(strPad As String) As List(Of PadTag)
            Dim lstPadTags As New List(Of PadTag)
            Using strmReader As New IO.StringReader(strPad)
                ' strPad is reused, first for the length prefix and then for the body. If the
                ' prefix is not numeric, strPad keeps just those three characters, so the record
                ' loop below finds no length and returns an empty list.
                strPad = ReadString(strmReader, 3)
                If strPad.Length < 3 Then ' Extay does not appear to output fixed byte lengths
                    Return lstPadTags
                End If
                Dim intLength As Integer
                If Integer.TryParse(strPad, intLength) Then
                    strPad = ReadString(strmReader, intLength)
                    If strPad.Length < intLength Then
                        Return lstPadTags
                    End If
                End If
            End Using
            ' Each pass reads one record. A body length of 0 gives an empty body, so the loop
            ' exits on its first read.
            Using strmReader As New IO.StringReader(strPad)
                Do
                    Dim strSubTag As String = ReadString(strmReader, 3)
                    If strSubTag.Length < 3 Then
                        Exit Do
                    End If
                    Dim strLength As String = ReadString(strmReader, 3)
                    If strLength.Length < 3 Then
                        Exit Do
                    End If
                    Dim intLength As Integer
                    ' A value length of 000 is accepted and gives an empty Value.
                    If Integer.TryParse(strLength, intLength) Then
                        Dim strValue As String = ReadString(strmReader, intLength)
                        If strValue.Length < intLength Then
                            Exit Do
                        End If
                        lstPadTags.Add(New PadTag(strSubTag, strValue))
                    Else
                        Exit Do
                    End If
                Loop
            End Using
            Return lstPadTags
        End Function
        ''' <summary>
        ''' ReadBlock keeps reading until intLength characters are read or the input ends, so a
        ''' shorter result always means the input ran out. Callers test for that by comparing
        ''' lengths. A length of 0 gives an empty string.
        ''' </summary>
        Private Shared Function ReadString(srReader As IO.StringReader, intLength As Integer) As String
            Dim cBuffer(intLength - 1) As Char
            Dim intReaded As Integer
            intReaded = srReader.ReadBlock(cBuffer, 0, intLength)
            Return New String(cBuffer, 0, intReaded)
        End Function
    End Structure

#Region "Events"

    Public Event MessageUpdated(sender As Object, e As MessageUpdatedEventArgs)

    Public Event QuestionAsked(sender As Object, e As QuestionAskedEventArgs)

    Public Event TransactionBegin(sender As Object, e As TransactionBeginEventArgs)

    Public Event TransactionComplete(sender As Object, e As TransactionCompleteEventArgs)

    Public Event TransactionError(sender As Object, e As TransactionErrorEventArgs)

    Public Event PrintReceipt(sender As Object, e As PrintReceiptEventArgs)

    Public Event SettlementReady()

#End Region

#Region "Private Properties"

    ''' <summary>
    ''' Receipt type announced by PrintReceiptEvent for any type other than "R" or "A"; it decides
    ''' how the next "R" receipt is reported. No method here resets it between transactions.
    ''' </summary>
    Private m_strNextReceiptType As String
    ''' <summary>
    ''' Set only by BeginSale and BeginRefund. CancelTransaction does nothing unless it is True.
    ''' </summary>
    Private m_blnInTransaction As Boolean
    ''' <summary>
    ''' Display text built by DisplayEvent from the two 20-character lines in DataField, joined by
    ''' CRLF when the second line is not blank.
    ''' </summary>
    Private m_strLastStatusText As String
    ''' <summary>
    ''' Set when PrintReceiptEvent raises a merchant copy, so that TransactionEvent does not raise a
    ''' second merchant copy from m_strLastReceipt.
    ''' </summary>
    Private m_blnMerchantReceiptPrinted As Boolean
    ''' <summary>
    ''' Text of the most recent "R" receipt. Every operation that starts a transaction clears it, so
    ''' TransactionEvent cannot print an earlier transaction's receipt.
    ''' </summary>
    Private m_strLastReceipt As String
    ''' <summary>
    ''' Reference passed to CheckPowerFail. GetLastTransactionEvent compares the terminal's last
    ''' TxnRef against it.
    ''' </summary>
    Private m_strLastTransactionRef As String
    ''' <summary>
    ''' The control's own PanSource, read before any sale sets it to keyed entry.
    ''' </summary>
    Private m_strDefaultPanSource As String

    ''' <summary>
    ''' Amounts as the caller requested them, which TransactionEvent reports in place of the
    ''' control's amounts. For a refund, m_decCashOut holds the cash-in amount.
    ''' </summary>
    Private m_decAmount As Decimal
    Private m_decCashOut As Decimal

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Starts a purchase. TransactionBegin is raised before the control is set up, and the result
    ''' comes later through TransactionEvent.
    ''' </summary>
    Public Sub BeginSale(decSaleAmount As Decimal, decCashOut As Decimal, blnIsMoto As Boolean)
        Log.LogDebug("BeginSale")

        m_strLastReceipt = Nothing
        m_blnInTransaction = True
        m_blnMerchantReceiptPrinted = False

        m_decAmount = decSaleAmount
        m_decCashOut = decCashOut

        Log.LogDebug("TransactionBegin")
        RaiseEvent TransactionBegin(Me, New TransactionBeginEventArgs(TransactionType.Sale, decSaleAmount, decCashOut))

        m_blnMerchantReceiptPrinted = False

        ' TransactionEvent and GetLastReceiptEvent report "P" as a Sale and any other type as a
        ' Refund.
        axCsdEft.TxnType = "P"
        axCsdEft.TxnRef = GenerateUnique()
        axCsdEft.DialogType = "touchscreen"
        axCsdEft.DialogTitle = "EFTPOS"
        axCsdEft.AmtPurchase = decSaleAmount
        axCsdEft.AmtCash = decCashOut
        axCsdEft.PrinterName = ""
        axCsdEft.ReceiptAutoPrint = False
        axCsdEft.EnableErrorDialog = False
        axCsdEft.EnableTopmost = False

        ' PanSource is captured once, on first use, before a MOTO sale can overwrite it with "K".
        ' Example: a MOTO sale captures the default and sets "K", and the next normal sale or
        ' refund puts the default back.
        If m_strDefaultPanSource Is Nothing Then
            m_strDefaultPanSource = axCsdEft.PanSource
        End If
        If blnIsMoto Then
            axCsdEft.PanSource = "K"
        Else
            axCsdEft.PanSource = m_strDefaultPanSource
        End If

        Log.LogDebug("DoTransaction")
        axCsdEft.DoTransaction()
    End Sub

    ''' <summary>
    ''' Cash in is added to the purchase amount and AmtCash is sent as 0. Example: refund 20 with
    ''' cash in 5 sends AmtPurchase 25. TransactionBegin reports cash as 0, but m_decCashOut keeps 5
    ''' for TransactionComplete.
    ''' </summary>
    Public Sub BeginRefund(decRefundAmount As Decimal, decCashIn As Decimal)
        Log.LogDebug("BeginRefund")

        m_strLastReceipt = Nothing
        m_blnInTransaction = True
        m_blnMerchantReceiptPrinted = False

        m_decAmount = decRefundAmount
        m_decCashOut = decCashIn

        Log.LogDebug("TransactionBegin")
        RaiseEvent TransactionBegin(Me, New TransactionBeginEventArgs(TransactionType.Refund, decRefundAmount, 0))

        m_blnMerchantReceiptPrinted = False

        axCsdEft.TxnType = "R"
        axCsdEft.TxnRef = GenerateUnique()
        axCsdEft.DialogType = "touchscreen"
        axCsdEft.DialogTitle = "EFTPOS"
        axCsdEft.AmtPurchase = decRefundAmount + decCashIn
        axCsdEft.AmtCash = 0
        ' Refunds always use the captured default PanSource and never keyed entry.
        If m_strDefaultPanSource Is Nothing Then
            m_strDefaultPanSource = axCsdEft.PanSource
        End If
        axCsdEft.PanSource = m_strDefaultPanSource
        axCsdEft.PrinterName = ""
        axCsdEft.ReceiptAutoPrint = False
        axCsdEft.EnableErrorDialog = False
        axCsdEft.EnableTopmost = False

        Log.LogDebug("DoTransaction")
        axCsdEft.DoTransaction()
    End Sub

    ''' <summary>
    ''' strType is passed through as TxnType unchecked. m_blnInTransaction is not set here, so
    ''' CancelTransaction only works during a settlement if an earlier sale or refund left the flag
    ''' True. The result arrives through SettlementEvent or DisplaySettlementEvent.
    ''' </summary>
    Public Sub DoSettlement(strType As String)
        Log.LogDebug("DoSettlement(" & Null(strType) & ")")

        m_strLastReceipt = Nothing

        Log.LogDebug("TransactionBegin")
        RaiseEvent TransactionBegin(Me, New TransactionBeginEventArgs(TransactionType.Settlement, 0, 0))

        m_blnMerchantReceiptPrinted = False

        axCsdEft.TxnType = strType
        axCsdEft.TxnRef = GenerateUnique()
        axCsdEft.DialogType = "touchscreen"
        axCsdEft.DialogTitle = "EFTPOS"
        axCsdEft.PrinterName = ""
        axCsdEft.ReceiptAutoPrint = False
        axCsdEft.EnableErrorDialog = False
        axCsdEft.EnableTopmost = False

        Log.LogDebug("DoSettlement")
        axCsdEft.DoSettlement()
        ' This is the same Hide and DoShowDialog(False) pair that DisplayEvent runs on every
        ' display update.
        axCsdEft.Hide()
        axCsdEft.DoShowDialog(False)
    End Sub

    ''' <summary>
    ''' First step of power-fail recovery. It only stores the caller's last known reference and asks
    ''' for the terminal's last transaction; GetLastTransactionEvent carries on from there.
    ''' </summary>
    Public Sub CheckPowerFail(strLastTransactionRef As String)
        Log.LogDebug("CheckPowerFail")

        m_strLastReceipt = Nothing

        Log.LogDebug("TransactionBegin")
        RaiseEvent TransactionBegin(Me, New TransactionBeginEventArgs(TransactionType.PowerFail, 0, 0))

        m_blnMerchantReceiptPrinted = False
        m_strLastTransactionRef = strLastTransactionRef

        axCsdEft.EnableErrorDialog = False

        Log.LogDebug("DoGetLastTransaction")
        axCsdEft.DoGetLastTransaction()

    End Sub

    ''' <summary>
    ''' A successful self test raises SettlementReady, not TransactionComplete; a failed one raises
    ''' TransactionError.
    ''' </summary>
    Public Sub TestTerminal()
        Log.LogDebug("TestTerminal")

        m_strLastReceipt = Nothing

        Log.LogDebug("TransactionBegin")
        RaiseEvent TransactionBegin(Me, New TransactionBeginEventArgs(TransactionType.TestTerminal, 0, 0))

        Log.LogDebug("DoSelfTest")
        axCsdEft.DoSelfTest()
    End Sub

    Public Sub ShowControlPanel()
        Log.LogDebug("ShowControlPanel")
        Log.LogDebug("DoControlPanel")
        axCsdEft.DoControlPanel()
    End Sub

    ''' <summary>
    ''' Uses the same DataField plus CsdReservedMethod1 channel as AnswerQuestion, with "0" where
    ''' AnswerQuestion sends "1" or "2".
    ''' </summary>
    Public Sub CancelTransaction()
        Log.LogDebug("CancelTransaction")
        If m_blnInTransaction Then
            axCsdEft.DataField = "0"
            Log.LogDebug("CsdReservedMethod1")
            axCsdEft.CsdReservedMethod1()
        End If
    End Sub

    ''' <summary>
    ''' Anything other than exactly "YES", including Nothing, sends "2".
    ''' </summary>
    Public Sub AnswerQuestion(strResponse As String)
        Log.LogDebug("AnswerQuestion(" & strResponse & ")")
        If strResponse = "YES" Then
            axCsdEft.DataField = "1"
            Log.LogDebug("CsdReservedMethod1(1)")
            axCsdEft.CsdReservedMethod1()
        Else
            axCsdEft.DataField = "2"
            Log.LogDebug("CsdReservedMethod1(2)")
            axCsdEft.CsdReservedMethod1()
        End If
    End Sub

#End Region

#Region "CSDEFT Events"

    ''' <summary>
    ''' Reports the same way as SettlementEvent, with the amounts and reference taken from the
    ''' control and a surcharge of 0.
    ''' </summary>
    Private Sub axCsdEft_DisplaySettlementEvent(sender As Object, e As EventArgs) Handles axCsdEft.DisplaySettlementEvent
        Log.LogDebug("DisplaySettlementEvent")

        If axCsdEft.Success Then
            Log.LogDebug("TransactionComplete")
            RaiseEvent TransactionComplete(Me, New TransactionCompleteEventArgs(TransactionType.Settlement, axCsdEft.AmtPurchase, axCsdEft.AmtCash, axCsdEft.Success, If(axCsdEft.Success, TransactionStatus.Approved, TransactionStatus.Declined), axCsdEft.TxnRef, axCsdEft.AuthCode, 0))
        Else
            Log.LogDebug("TransactionError")
            RaiseEvent TransactionError(Me, New TransactionErrorEventArgs(TransactionType.Settlement, 0, 0, axCsdEft.ResponseText))
        End If

    End Sub

    ''' <summary>
    ''' Last step of power-fail recovery. Success here means the receipt was fetched, and the
    ''' customer copy is raised before TransactionComplete. Approval comes from LastTxnSuccess, and
    ''' the amounts come from the control rather than m_decAmount.
    ''' </summary>
    Private Sub axCsdEft_GetLastReceiptEvent(sender As Object, e As EventArgs) Handles axCsdEft.GetLastReceiptEvent
        Log.LogDebug("GetLastReceiptEvent")

        Dim decSurcharge As Decimal

        If axCsdEft.Success Then
            Log.LogDebug("PrintReceipt(CustomerCopy)")
            RaiseEvent PrintReceipt(Me, New PrintReceiptEventArgs(ReceiptType.CustomerCopy, axCsdEft.Receipt))
            Log.LogDebug("PrintReceipt(CustomerCopy) done")

            If axCsdEft.TxnType = "P" Then
                Log.LogDebug("TransactionComplete(Sale)")
                decSurcharge = GetSurchargeFromPAD(axCsdEft.PurchaseAnalysisData)
                RaiseEvent TransactionComplete(Me, New TransactionCompleteEventArgs(TransactionType.Sale, axCsdEft.AmtPurchase, axCsdEft.AmtCash, axCsdEft.LastTxnSuccess, If(axCsdEft.LastTxnSuccess, TransactionStatus.Approved, TransactionStatus.Declined), axCsdEft.TxnRef, axCsdEft.AuthCode, decSurcharge))
                Log.LogDebug("TransactionComplete(Sale) done")
            Else
                Log.LogDebug("TransactionComplete(Refund)")
                decSurcharge = GetSurchargeFromPAD(axCsdEft.PurchaseAnalysisData)
                RaiseEvent TransactionComplete(Me, New TransactionCompleteEventArgs(TransactionType.Refund, axCsdEft.AmtPurchase, axCsdEft.AmtCash, axCsdEft.LastTxnSuccess, If(axCsdEft.LastTxnSuccess, TransactionStatus.Approved, TransactionStatus.Declined), axCsdEft.TxnRef, axCsdEft.AuthCode, decSurcharge))
                Log.LogDebug("TransactionComplete(Refund) done")
            End If
        Else
            Log.LogDebug("TransactionError(PowerFail)")
            RaiseEvent TransactionError(Me, New TransactionErrorEventArgs(TransactionType.PowerFail, axCsdEft.AmtPurchase, axCsdEft.AmtCash, axCsdEft.ResponseText))
            Log.LogDebug("TransactionError(PowerFail) done")
        End If

        Log.LogDebug("GetLastReceiptEvent done")

    End Sub

    ''' <summary>
    ''' If the terminal's last reference matches the one given to CheckPowerFail, it is reported as
    ''' a PowerFail error. Otherwise DoGetLastReceipt is queued with BeginInvoke, so it runs on the
    ''' form's thread after this handler returns, and the result arrives in GetLastReceiptEvent.
    ''' </summary>
    Private Sub axCsdEft_GetLastTransactionEvent(sender As Object, e As EventArgs) Handles axCsdEft.GetLastTransactionEvent
        Log.LogDebug("GetLastTransactionEvent")

        If axCsdEft.Success Then

            If axCsdEft.TxnRef = m_strLastTransactionRef Then
                Log.LogDebug("TransactionError(PowerFail)")
                RaiseEvent TransactionError(Me, New TransactionErrorEventArgs(TransactionType.PowerFail, axCsdEft.AmtPurchase, axCsdEft.AmtCash, "Last transaction already processed."))
            Else
                axCsdEft.MessageType = 0
                axCsdEft.DataField = ""
                Me.BeginInvoke(Sub()
                                   Log.LogDebug("DoGetLastReceipt")
                                   Call axCsdEft.DoGetLastReceipt()
                               End Sub)
            End If
        Else
            Log.LogDebug("TransactionError(PowerFail)")
            RaiseEvent TransactionError(Me, New TransactionErrorEventArgs(TransactionType.PowerFail, 0, 0, axCsdEft.ResponseText))
        End If
    End Sub

    Private Sub axCsdEft_SelfTestEvent(sender As Object, e As EventArgs) Handles axCsdEft.SelfTestEvent
        Log.LogDebug("SelfTestEvent")
        If axCsdEft.Success Then
            Log.LogDebug("SettlementReady")
            RaiseEvent SettlementReady()
        Else
            Log.LogDebug("TransactionError(TestTerminal)")
            RaiseEvent TransactionError(Me, New TransactionErrorEventArgs(TransactionType.TestTerminal, 0, 0, axCsdEft.ResponseText))
        End If
    End Sub

    Private Sub axCsdEft_SettlementEvent(sender As Object, e As EventArgs) Handles axCsdEft.SettlementEvent
        Log.LogDebug("SettlementEvent")
        If axCsdEft.Success Then
            Log.LogDebug("TransactionComplete(Settlement)")
            RaiseEvent TransactionComplete(Me, New TransactionCompleteEventArgs(TransactionType.Settlement, axCsdEft.AmtPurchase, axCsdEft.AmtCash, axCsdEft.Success, If(axCsdEft.Success, TransactionStatus.Approved, TransactionStatus.Declined), axCsdEft.TxnRef, axCsdEft.AuthCode, 0))
        Else
            Log.LogDebug("TransactionError(Settlement)")
            RaiseEvent TransactionError(Me, New TransactionErrorEventArgs(TransactionType.Settlement, 0, 0, axCsdEft.ResponseText))
        End If
    End Sub

    ''' <summary>
    ''' Order matters: a fallback merchant copy, then MessageUpdated with ResponseText, then
    ''' TransactionComplete, then Hide. The fallback fires only on success when PrintReceiptEvent
    ''' captured a receipt but never raised a merchant copy. TransactionComplete is raised on a
    ''' decline too, with Declined status.
    ''' </summary>
    Private Sub axCsdEft_TransactionEvent(sender As Object, e As EventArgs) Handles axCsdEft.TransactionEvent
        Log.LogDebug("TransactionEvent")

        Dim decSurcharge As Decimal

        If axCsdEft.Success AndAlso Not m_blnMerchantReceiptPrinted AndAlso m_strLastReceipt IsNot Nothing Then
            Log.LogDebug("PrintReceipt(MerchantCopy)")
            RaiseEvent PrintReceipt(Me, New PrintReceiptEventArgs(ReceiptType.MerchantCopy, m_strLastReceipt))
        End If

        If axCsdEft.TxnType = "P" Then
            Log.LogDebug("MessageUpdated")
            RaiseEvent MessageUpdated(Me, New MessageUpdatedEventArgs(axCsdEft.ResponseText))
            Log.LogDebug("TransactionComplete(Sale)")
            decSurcharge = GetSurchargeFromPAD(axCsdEft.PurchaseAnalysisData)
            ' Amounts are the ones stored by BeginSale or BeginRefund, not the control's own.
            RaiseEvent TransactionComplete(Me, New TransactionCompleteEventArgs(TransactionType.Sale, m_decAmount, m_decCashOut, axCsdEft.Success, If(axCsdEft.Success, TransactionStatus.Approved, TransactionStatus.Declined), axCsdEft.TxnRef, axCsdEft.AuthCode, decSurcharge))
        Else
            Log.LogDebug("MessageUpdated")
            RaiseEvent MessageUpdated(Me, New MessageUpdatedEventArgs(axCsdEft.ResponseText))
            Log.LogDebug("TransactionComplete(Refund)")
            decSurcharge = GetSurchargeFromPAD(axCsdEft.PurchaseAnalysisData)
            RaiseEvent TransactionComplete(Me, New TransactionCompleteEventArgs(TransactionType.Refund, m_decAmount, m_decCashOut, axCsdEft.Success, If(axCsdEft.Success, TransactionStatus.Approved, TransactionStatus.Declined), axCsdEft.TxnRef, axCsdEft.AuthCode, decSurcharge))
        End If
        axCsdEft.Hide()
    End Sub

    ''' <summary>
    ''' Receipts arrive in two steps. A non-"R", non-"A" type is remembered, and the next "R" brings
    ''' the text and is reported by that remembered type. Example: "M" then "R" raises MerchantCopy
    ''' and sets the printed flag. An "R" with an unmatched or unset remembered type raises nothing
    ''' but still stores the text.
    ''' </summary>
    Private Sub axCsdEft_PrintReceiptEvent(sender As Object, e As AxCSDEFTLib._DCsdEftEvents_PrintReceiptEventEvent) Handles axCsdEft.PrintReceiptEvent
        Log.LogDebug("PrintReceiptEvent(receiptType=" & Null(e.receiptType) & ", m_strNextReceiptType=" & Null(m_strNextReceiptType) & ")")
        If e.receiptType = "R" Then
            m_strLastReceipt = axCsdEft.Receipt
            Select Case m_strNextReceiptType
                Case "C"
                    Log.LogDebug("PrintReceipt(CustomerCopy)")
                    RaiseEvent PrintReceipt(Me, New PrintReceiptEventArgs(ReceiptType.CustomerCopy, axCsdEft.Receipt))
                Case "M"
                    m_blnMerchantReceiptPrinted = True
                    Log.LogDebug("PrintReceipt(MerchantCopy)")
                    RaiseEvent PrintReceipt(Me, New PrintReceiptEventArgs(ReceiptType.MerchantCopy, axCsdEft.Receipt))
                Case "S"
                    Log.LogDebug("PrintReceipt(Settlement)")
                    RaiseEvent PrintReceipt(Me, New PrintReceiptEventArgs(ReceiptType.Settlement, axCsdEft.Receipt))
                Case "L"
                    Log.LogDebug("PrintReceipt(Logon)")
                    RaiseEvent PrintReceipt(Me, New PrintReceiptEventArgs(ReceiptType.Logon, axCsdEft.Receipt))
                Case "A"
                    Log.LogDebug("PrintReceipt(Audit)")
                    RaiseEvent PrintReceipt(Me, New PrintReceiptEventArgs(ReceiptType.Audit, axCsdEft.Receipt))
            End Select
        ElseIf e.receiptType = "A" Then
            Log.LogDebug("PrintReceipt(CustomerCopy)")
            RaiseEvent PrintReceipt(Me, New PrintReceiptEventArgs(ReceiptType.CustomerCopy, axCsdEft.Receipt))
        Else
            m_strNextReceiptType = e.receiptType
        End If
    End Sub

    ''' <summary>
    ''' DataField must hold at least 40 characters, two 20-character display lines, or Substring
    ''' fails. Example: "INSERT CARD" padded to 20 characters followed by 20 spaces gives the status
    ''' "INSERT CARD" on one line.
    ''' </summary>
    Private Sub axCsdEft_DisplayEvent(sender As Object, e As EventArgs) Handles axCsdEft.DisplayEvent
        Log.LogDebug("DisplayEvent(CsdReservedString1=" & Null(axCsdEft.CsdReservedString1) & ", DataField=" & Null(axCsdEft.DataField).Replace(vbCr, "<CR>").Replace(vbLf, "<LF>") & ")")

        Dim strPrompt As String = axCsdEft.CsdReservedString1

        Dim strDataField As String = axCsdEft.DataField
        If strDataField.Substring(20, 20).Trim.Length > 0 Then
            m_strLastStatusText = String.Join(vbCrLf, strDataField.Substring(0, 20).Trim, strDataField.Substring(20, 20).Trim)
        Else
            m_strLastStatusText = strDataField.Substring(0, 20).Trim
        End If

        axCsdEft.Hide()
        axCsdEft.DoShowDialog(False)
        ' The form caption shows the raw CsdReservedString1.
        Me.Text = axCsdEft.CsdReservedString1

        ' The last character of CsdReservedString1 chooses the handling: "6" is answered
        ' automatically with "1", "1" or "2" raises a YES/NO question for the caller to pass to
        ' AnswerQuestion, and any other value is shown as a message.
        If axCsdEft.CsdReservedString1.EndsWith("6") Then
            ' INPUT COMPLETED
            axCsdEft.DataField = "1"
            axCsdEft.CsdReservedMethod1()
        ElseIf axCsdEft.CsdReservedString1.EndsWith("1") Then
            Log.LogDebug("QuestionAsked")
            RaiseEvent QuestionAsked(Me, New QuestionAskedEventArgs(m_strLastStatusText, {"YES", "NO"}))
        ElseIf axCsdEft.CsdReservedString1.EndsWith("2") Then
            Log.LogDebug("QuestionAsked")
            RaiseEvent QuestionAsked(Me, New QuestionAskedEventArgs(m_strLastStatusText, {"YES", "NO"}))
        Else
            Log.LogDebug("MessageUpdated")
            RaiseEvent MessageUpdated(Me, New MessageUpdatedEventArgs(m_strLastStatusText))
        End If
    End Sub

    ''' <summary>
    ''' Returns the first SUR tag whose value parses as a whole number, divided by 100. Example:
    ''' "0150" gives 1.50. A return of 0 can mean no PAD, no SUR tag, a non-numeric value or a parse
    ''' exception.
    ''' </summary>
    Private Function GetSurchargeFromPAD(strPad As String) As Decimal
        Dim lstTags As New List(Of PadTag)
        Dim lngSurcharge As Long

        ' SUR	10	Surcharge	Cents	FALSE				Surcharge.

        If strPad Is Nothing OrElse strPad.Length < 6 Then Return 0

        Log.LogDebug("GetSurchargeFromPAD: PAD=" & If(strPad, "<NULL>"))

        Try
            For Each objTag As PadTag In PadTag.Load(strPad)
                If objTag.Tag = "SUR" Then
                    ' A SUR value that does not parse is skipped, and the search goes on to any
                    ' later SUR tag.
                    If Long.TryParse(objTag.Value, lngSurcharge) Then
                        Log.LogDebug("GetSurchargeFromPAD: Surcharge=" & CDec(lngSurcharge) / 100)
                        Return CDec(lngSurcharge) / 100
                    End If
                End If
            Next
            Log.LogDebug("GetSurchargeFromPAD: Surcharge not found")
        Catch ex As Exception
            ' Exceptions from parsing are logged and swallowed, so callers get 0 instead of an
            ' error.
            Log.LogDebug("GetSurchargeFromPAD: Exception " & ex.GetType.Name & ": " & ex.Message)
        End Try

        Return 0
    End Function

#End Region

End Class
