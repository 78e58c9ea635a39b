Imports System.Text

''' <summary>
''' Dialog that takes a gift card number by scanner or keypad, queries the card in the background
''' and then sells, charges, refunds, tops up or shows it, depending on Mode. Callers read GiftCard,
''' Code and Amount after an OK result.
''' </summary>
Public Class frmPopupGiftCard

#Region "Types"
    Enum GiftCardMode
        BuyingCard
        UsingCard
        RefundingCard
        ToppingUpCard
        CheckingBalance
    End Enum

    ''' <summary>
    ''' Bundles code and amount because RunWorkerAsync accepts a single argument.
    ''' </summary>
    Private Class CreateArgs
        Public ReadOnly Property Code As String
        Public ReadOnly Property Amount As Decimal
        Public Sub New(strCode As String, decAmount As Decimal)
            Code = strCode
            Amount = decAmount
        End Sub
    End Class
#End Region

#Region "Properties"
    Public Property Mode As GiftCardMode
    ''' <summary>
    ''' Caps the amount prompt in UsingCard and RefundingCard modes.
    ''' </summary>
    Public Property MaxAmount As Decimal
    ''' <summary>
    ''' Input for a preset card number, and output holding the card's code after a lookup, sale or
    ''' creation.
    ''' </summary>
    Public Property Code As String
    Public ReadOnly Property GiftCard As GiftCard
        Get
            Return m_gcCard
        End Get
    End Property
    Public ReadOnly Property Amount As Decimal
        Get
            Return m_decAmount
        End Get
    End Property

#End Region
#Region "Fields"
    Private m_gcCard As GiftCard
    Private m_decAmount As Decimal
    Private WithEvents m_srScan As ScanReceiver
    Private WithEvents m_bwQuery As New System.ComponentModel.BackgroundWorker
    Private WithEvents m_bwDeduct As New System.ComponentModel.BackgroundWorker
    Private WithEvents m_bwRefund As New System.ComponentModel.BackgroundWorker
    Private WithEvents m_bwCreate As New System.ComponentModel.BackgroundWorker
#End Region

#Region "Form Events"
    Private Sub frmPopupGiftCard_Load(sender As Object, e As EventArgs) Handles Me.Load
        modGlobals.g_objDisplayManager.CheckFormBounds(Me)

        ' Created here and disposed in Closed. Every Show method sets its Enabled, so it must
        ' exist before ShowScan runs.
        m_srScan = New ScanReceiver()

        butMacro1.Text = Config.GiftCardEntryMacro1
        butMacro2.Text = Config.GiftCardEntryMacro2

        ' SetFormMode and ShowScan must run before a preset Code is copied into txtEntry, because
        ' ShowScan clears txtEntry.
        SetFormMode(Mode)
        ShowScan()

        ' A preset Code skips manual entry and starts the query immediately.
        If Code IsNot Nothing Then
            txtEntry.Text = Code
            GiftCardEntered(Code)
        End If
    End Sub

    Private Sub frmPopupGiftCard_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        m_srScan.Dispose()
        m_srScan = Nothing
    End Sub
#End Region

#Region "Scanner events"
    Private Sub m_srScan_OnScanEvent(sender As Object, e As modPosEventArgs.ScannerEventArgs) Handles m_srScan.OnScanEvent
        ' Empty scans are ignored.
        If Not String.IsNullOrEmpty(e.ScannerData) Then
            txtEntry.Text = e.ScannerData

            GiftCardEntered(e.ScannerData)
        End If
    End Sub
#End Region

#Region "Macro Events"
    Private Sub butMacro1_Click(sender As Object, e As EventArgs) Handles butMacro1.Click
        ' The macro text is typed into the active textbox like keypad input; it does not submit
        ' the entry.
        kpKeypad.OnInput(Config.GiftCardEntryMacro1)
    End Sub

    Private Sub butMacro2_Click(sender As Object, e As EventArgs) Handles butMacro2.Click
        kpKeypad.OnInput(Config.GiftCardEntryMacro2)
    End Sub
#End Region

#Region "ATM events"
    Private Sub atmManager_EnterChainEndReached(ByVal sender As Object, ByVal e As EventArgs) Handles atmManager.EnterChainEndReached
        If (mpcContainer.SelectedPage Is mppScan) Then
            'We are on the 'scan' page.
            If String.IsNullOrEmpty(txtEntry.Text) = False Then
                'And the user pressed 'Enter' after entering a number
                GiftCardEntered(txtEntry.Text)
            End If

        ElseIf (mpcContainer.SelectedPage Is mppAmount) Then
            'We are on the amount page.
            Dim decAmount As Decimal

            ' An unparsable amount, or a payment outside the allowed range, is ignored and the
            ' amount page stays open. Parsing uses the current culture.
            If Decimal.TryParse(txtAmount.Text, decAmount) AndAlso
               (Mode <> GiftCardMode.UsingCard OrElse
                (decAmount >= 0 AndAlso decAmount <= Math.Min(m_gcCard.CurrentValue, Me.MaxAmount))) Then
                ' The card number is taken from txtEntry, not from Code. This works because
                ' ShowAmount leaves txtEntry untouched. ShowScan clears it, so an amount can only
                ' follow a scan that has not been reset.
                GiftCardValueEntered(txtEntry.Text, decAmount)
            End If
        End If
    End Sub
#End Region

#Region "BW Query events"

    Private Sub m_bwQuery_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles m_bwQuery.DoWork
        e.Result = GiftCard.LoadCode(CStr(e.Argument))
    End Sub

    Private Sub m_bwQuery_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles m_bwQuery.RunWorkerCompleted
        If e.Error IsNot Nothing Then
            ShowError(e.Error.Message)
        Else
            m_gcCard = CType(e.Result, GiftCard)
            ' Code becomes Nothing when the card is not found. GiftCardObtained treats a Nothing
            ' card as not found in every mode.
            Code = m_gcCard?.Code
            GiftCardObtained()
        End If
    End Sub
#End Region

#Region "BW Deduction events"

    Private Sub m_bwDeduct_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles m_bwDeduct.DoWork
        Dim decAmount As Decimal = CDec(e.Argument)
        ' Runs on the worker thread. An exception thrown here surfaces as e.Error in the completed
        ' handler and is shown on the error page.
        m_gcCard.DeductValueFromCard(decAmount)
    End Sub

    Private Sub m_bwDeduct_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles m_bwDeduct.RunWorkerCompleted
        If e.Error IsNot Nothing Then
            ShowError(e.Error.Message)
        Else
            'Card has been deducted, we are done.
            Me.DialogResult = DialogResult.OK
        End If
    End Sub
#End Region

#Region "BW Refund events"

    Private Sub m_bwRefund_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles m_bwRefund.DoWork
        Dim decAmount As Decimal = CDec(e.Argument)

        ' An active card receives the refund as added value. An inactive variable card is
        ' activated with it. Any other card raises an exception, which reaches ShowError through
        ' e.Error.
        If m_gcCard.Active = True Then
            'Card is active, we simply top up the value.
            m_gcCard.AddValueToCard(decAmount)
        ElseIf m_gcCard.IsVariable Then
            'Card is not active, and is variable - we can activate it now.
            m_gcCard.Activate(decAmount)
        Else
            Throw New Exception("This gift card is not activated, and has a pre-defined value." + vbCrLf + vbCrLf +
                                "Please use an already-activated gift card, or an inactive gift card that is currently unvalued.")
        End If
    End Sub

    Private Sub m_bwRefund_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles m_bwRefund.RunWorkerCompleted
        If e.Error IsNot Nothing Then
            ShowError(e.Error.Message)
        Else
            'Card has been refunded, we are done.
            Me.DialogResult = DialogResult.OK
        End If
    End Sub

#End Region

#Region "BW Create events"
    Private Sub m_bwCreate_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles m_bwCreate.DoWork
        Dim ccaArgs = TryCast(e.Argument, CreateArgs)

        If ccaArgs IsNot Nothing Then
            'Get default expiry
            Dim dtmExpiry As Date?

            If Config.GiftCardSetExpiryOnActivate Then
                ' The expiry is midnight today plus the configured offset. When expiry-on-activate
                ' is off, dtmExpiry stays Nothing and the card gets no expiry.
                dtmExpiry = Date.Now.Date + Config.GiftCardExpiryOffset
            End If

            Dim gcCreated = GiftCard.CreateGiftCard(ccaArgs.Code, ccaArgs.Amount, dtmExpiry)

            gcCreated.Activate()

            e.Result = gcCreated
        Else
            e.Result = Nothing
        End If

    End Sub

    Private Sub m_bwCreate_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles m_bwCreate.RunWorkerCompleted
        If e.Error IsNot Nothing Then
            ShowError(e.Error.Message)
        Else
            m_gcCard = CType(e.Result, GiftCard)
            Code = m_gcCard.Code

            ' Hidden so the create option does not reappear the next time the result page is
            ' shown.
            butCreate.Visible = False

            ShowCardStatus(m_gcCard)
        End If
    End Sub
#End Region

#Region "Button events"
    Private Sub butErrorBack_Click(sender As Object, e As EventArgs) Handles butErrorBack.Click
        ShowScan()
    End Sub

    Private Sub butCreate_Click(sender As Object, e As EventArgs) Handles butCreate.Click
        ShowAmount()
    End Sub
#End Region

#Region "Functions"
    Private Sub GiftCardEntered(strCardNumber As String)
        'Query the card first
        ShowQuery("Please wait, querying gift card...")
        ' ShowQuery runs first so the scanner is disabled and no textbox is enrolled while the
        ' query runs. Calling RunWorkerAsync on a busy worker throws InvalidOperationException.
        m_bwQuery.RunWorkerAsync(strCardNumber)
    End Sub

    Private Sub GiftCardObtained()
        Select Case Mode
            Case GiftCardMode.BuyingCard
                If m_gcCard Is Nothing Then
                    If Config.CreateGiftCardOnSale Then
                        'Gift card does not exist, but we are told to create it on sale.
                        ShowAmount()
                    Else
                        'We are buying a gift card, but the card does not exist.
                        ShowResult("Gift card not found.")
                    End If
                Else
                    'We are buying a card, and the card exists. If it's already valued, show a message.
                    If m_gcCard.Active = True Then
                        ShowResult("Gift card is already active.")
                    ElseIf m_gcCard.IsVariable Then
                        'Gift card is variable - its value has not yet been set.
                        ShowAmount()
                    Else
                        'Gift card already has a set value.
                        Me.DialogResult = DialogResult.OK
                    End If
                End If
            Case GiftCardMode.UsingCard

                'We are using a card, asking for amount from the card.
                If m_gcCard Is Nothing Then
                    ShowResult("Gift card not found.")
                ElseIf m_gcCard.Active = False Then
                    ShowResult("Gift card is not active.")
                ElseIf m_gcCard.Expiry.HasValue AndAlso m_gcCard.Expiry.Value.Date < Date.Now.Date Then
                    ShowResult("Gift card has expired.")
                Else
                    ' The prompt and prefill are capped at the lower of balance and MaxAmount. For
                    ' example, a balance of 30.00 with MaxAmount 12.50 shows "Enter up to 12.50".
                    ShowAmount(Math.Min(m_gcCard.CurrentValue, Me.MaxAmount))
                End If

            Case GiftCardMode.RefundingCard
                'We are refunding a card, asking for amount.
                'Gift card can be activated, or can be empty.
                If m_gcCard Is Nothing Then
                    ShowResult("Gift card not found.")
                ElseIf m_gcCard.Active = False AndAlso Not m_gcCard.IsVariable Then
                    ShowResult("Gift card is not active.")
                ElseIf m_gcCard.Expiry.HasValue AndAlso m_gcCard.Expiry.Value.Date < Date.Now.Date Then
                    ShowResult("Gift card has expired.")
                Else
                    ShowAmount(Me.MaxAmount)
                End If

            Case GiftCardMode.ToppingUpCard
                'We are topping up a card, asking for amount to add
                If m_gcCard Is Nothing Then
                    ShowResult("Gift card not found.")
                ElseIf m_gcCard.Active = False Then
                    ShowResult("Gift card is not active.")
                ElseIf m_gcCard.Expiry.HasValue AndAlso m_gcCard.Expiry.Value.Date < Date.Now.Date Then
                    ShowResult("Gift card has expired.")
                Else
                    ShowAmount()
                End If

            Case GiftCardMode.CheckingBalance
                'We don't care if its active or not, show the card information simply.
                'We added the flexibility to create the gift card on this screen.
                Dim strInfo As New StringBuilder

                If m_gcCard Is Nothing Then
                    ' The create button appears only when configuration allows manual creation.
                    butCreate.Visible = Config.AllowCreateManualGiftCard
                    ShowResult("Gift card not found. Do you want to create this card?")
                Else
                    ShowCardStatus(m_gcCard)
                End If

        End Select
    End Sub

    Private Sub GiftCardValueEntered(strCode As String, decValue As Decimal)
        ' The amount is stored before branching so Amount holds the entered value whatever mode
        ' closes the form.
        m_decAmount = decValue

        'When value is entered
        Select Case Mode
            Case GiftCardMode.BuyingCard
                Dim dtmExpiry As Date?

                If Config.GiftCardSetExpiryOnActivate Then
                    dtmExpiry = Date.Now.Date + Config.GiftCardExpiryOffset
                End If

                ' Buying only builds a temporary card container. This form writes nothing for a
                ' sale; the caller completes it using GiftCard and Amount.
                m_gcCard = GiftCard.CreateTemporaryGiftCardContainer(strCode, decValue, dtmExpiry)
                Me.Code = m_gcCard.Code

                'This value has been confirmed, so we can complete this form.
                Me.DialogResult = DialogResult.OK

            Case GiftCardMode.UsingCard
                ShowQuery("Please wait, deducting from gift card...")
                m_bwDeduct.RunWorkerAsync(decValue)

            Case GiftCardMode.RefundingCard
                ShowQuery("Please wait, refunding to gift card...")
                m_bwRefund.RunWorkerAsync(decValue)

            Case GiftCardMode.CheckingBalance

                If Config.AllowCreateManualGiftCard Then
                    'Create the gift card.
                    ShowQuery("Please wait, creating gift card...")
                    m_bwCreate.RunWorkerAsync(New CreateArgs(strCode, decValue))
                Else
                    'Do not create the gift card, but return OK regardless.
                    Me.DialogResult = DialogResult.OK
                End If

            ' ToppingUpCard lands here. No card write happens in this form; the caller applies
            ' Amount to GiftCard.
            Case Else
                Me.DialogResult = DialogResult.OK
        End Select
    End Sub
#End Region

#Region "Form functions"
    Private Sub SetFormMode(gcmMode As GiftCardMode)
        Select Case gcmMode
            Case GiftCardMode.BuyingCard : Me.Text = "Buy Gift Card"
            Case GiftCardMode.UsingCard : Me.Text = "Pay with Gift Card"
            Case GiftCardMode.RefundingCard : Me.Text = "Refund to Gift Card"
            Case GiftCardMode.ToppingUpCard : Me.Text = "Top Up Gift Card"
            Case GiftCardMode.CheckingBalance : Me.Text = "Check Gift Card Balance"
        End Select
    End Sub

    Private Sub ShowScan()
        mpcContainer.SelectedPage = mppScan

        m_srScan.Enabled = True

        'Show keypad
        atmManager.EnrolledTextboxes.Clear()
        atmManager.EnrolledTextboxes.AddRange({txtEntry})
        atmManager.ActiveTextbox = txtEntry
        atmManager.KeyInputControl = kpKeypad

        ' The entry is cleared every time this page is shown, including when returning from the
        ' error page.
        txtEntry.Text = String.Empty
        txtEntry.Focus()
        Me.ActiveControl = txtEntry
    End Sub

    Private Sub ShowAmount()
        'Scanner is no longer enabled on this page.
        m_srScan.Enabled = False

        'Show the keypad
        lblAmountPrompt.Text = "Enter amount"

        mpcContainer.SelectedPage = mppAmount

        atmManager.EnrolledTextboxes.Clear()
        atmManager.EnrolledTextboxes.AddRange({txtAmount})
        atmManager.ActiveTextbox = txtAmount
        atmManager.KeyInputControl = kpAmount

        txtAmount.Text = String.Empty
        txtAmount.Focus()
        Me.ActiveControl = txtAmount
    End Sub

    Private Sub ShowAmount(decMaxAmount As Decimal)
        'Scanner is no longer enabled on this page.
        m_srScan.Enabled = False

        'Show the keypad
        lblAmountPrompt.Text = "Enter up to " + decMaxAmount.ToString("F2")

        mpcContainer.SelectedPage = mppAmount

        atmManager.EnrolledTextboxes.Clear()
        atmManager.EnrolledTextboxes.AddRange({txtAmount})
        atmManager.ActiveTextbox = txtAmount
        atmManager.KeyInputControl = kpAmount

        ' The field is prefilled with the maximum, so pressing Enter immediately uses the full
        ' allowed amount.
        txtAmount.Text = decMaxAmount.ToString("F2")
        txtAmount.Focus()
    End Sub

    Private Sub ShowQuery(strQueryMessage As String)
        'Scanner is no longer enabled on this page.
        m_srScan.Enabled = False

        lblQueryTitle.Text = strQueryMessage

        'Show the query page.
        mpcContainer.SelectedPage = mppQuery

        'In case of on-screen keyboard
        atmManager.EnrolledTextboxes.Clear()
    End Sub

    Private Sub ShowError(strErrorText As String)
        'Scanner is no longer enabled on this page.
        m_srScan.Enabled = False

        lblErrorText.Text = strErrorText

        mpcContainer.SelectedPage = mppError
    End Sub

    Private Sub ShowResult(strResultText As String)
        'Scanner is no longer enabled on this page.
        m_srScan.Enabled = False

        lblResult.Text = strResultText
        lblResult.TextAlign = ContentAlignment.MiddleCenter

        mpcContainer.SelectedPage = mppResult

        'In case of on-screen keyboard
        atmManager.EnrolledTextboxes.Clear()
    End Sub

    Private Sub ShowCardStatus(gcCard As GiftCard)
        'Scanner is no longer enabled on this page.
        m_srScan.Enabled = False

        gcdCardDisplay.GiftCard = gcCard

        mpcContainer.SelectedPage = mppGiftCardStatus

        'In case of on-screen keyboard
        atmManager.EnrolledTextboxes.Clear()
    End Sub
#End Region
End Class
