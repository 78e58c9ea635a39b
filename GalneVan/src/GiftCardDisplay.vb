''' <summary>
''' Shows a gift card's code, active state, balance and expiry as paired text fields, labels and
''' status pictures. Assigning the GiftCard property stores the card and then calls
''' LoadGiftCardStatus, so every control is refreshed from the card just assigned. Assigning Nothing
''' switches the controls to a "not found" state. The status pictures use success, warning or
''' failure images from the project resources.
''' </summary>
Public Class GiftCardDisplay
    ''' <summary>
    '''   The currently-associated <see cref="GiftCard"/> object.
    ''' </summary>
    ''' <value>The <see cref="GiftCard"/> object.</value>
    ''' <returns>The <see cref="GiftCard"/> object.</returns>
    Public Property GiftCard As GiftCard
        Get
            Return Me.m_gcGiftCard
        End Get
        Set(value As GiftCard)
            Me.m_gcGiftCard = value
            ' Passing Nothing still runs the load, which clears the balance and expiry details and
            ' marks the card as not found.
            Me.LoadGiftCardStatus(Me.m_gcGiftCard)
        End Set
    End Property
    Private m_gcGiftCard As GiftCard
    Private Sub LoadGiftCardStatus(gcCard As GiftCard)
        If gcCard IsNot Nothing Then
            Me.aslGiftCardCode.Text = gcCard.Code
            If gcCard.Active Then
                Me.lblCardStatus.Text = "Active"
                Me.pbCardStatus.Image = My.Resources.TransactionSuccess
            Else
                Me.lblCardStatus.Text = "Inactive"
                Me.pbCardStatus.Image = My.Resources.TransactionFailed
            End If
            ' A variable-value card shows no amount, and its balance icon is the failure image
            ' even when the card is active.
            If gcCard.IsVariable Then
                Me.aslGiftCardBalance.Text = "$-.--"
                Me.lblCardBalance.Text = "Not set"
                Me.pbCardBalance.Image = My.Resources.TransactionFailed
            Else
                ' "C2" formats the value as currency with two decimals in the current culture.
                Me.aslGiftCardBalance.Text = gcCard.CurrentValue.ToString("C2")
                Me.lblCardBalance.Text = gcCard.CurrentValue.ToString("C2")
                Me.pbCardBalance.Image = My.Resources.TransactionSuccess
            End If
            If gcCard.Expiry.HasValue Then
                ' Only dates are compared, and the time of day is ignored. For example, if today
                ' is 1 Mar, an expiry of 29 Mar is 28 days away and counts as "Not expired", while
                ' 28 Mar falls into the warning branch.
                If gcCard.Expiry.Value.Date >= DateTime.Now.Date.AddDays(28) Then
                    Me.aslGiftCardExpiry.Text = String.Format("Expires: {0:d}", gcCard.Expiry.Value)
                    Me.lblCardExpiry.Text = gcCard.Expiry.Value.ToString("ddd, dd MMM yyyy")
                    Me.pbCardExpiry.Image = My.Resources.TransactionSuccess
                    Me.lblCardExpiryStatus.Text = "Not expired"
                    Me.pbCardExpiryStatus.Image = My.Resources.TransactionSuccess
                ElseIf gcCard.Expiry.Value.Date >= DateTime.Now.Date Then
                    Me.aslGiftCardExpiry.Text = String.Format("Expires: {0:d}", gcCard.Expiry.Value)
                    Me.lblCardExpiry.Text = gcCard.Expiry.Value.ToString("ddd, dd MMM yyyy")
                    Me.pbCardExpiry.Image = My.Resources.TransactionSuccess
                    ' Both values are date-only, so the day count is whole. An expiry of today
                    ' shows "Expires 0 days" with the warning icon.
                    Me.lblCardExpiryStatus.Text = String.Format("Expires {0:0} days", (gcCard.Expiry.Value.Date - DateTime.Now.Date).TotalDays)
                    Me.pbCardExpiryStatus.Image = My.Resources.WarningIcon
                Else
                    ' Past the expiry date, the date is still shown but both expiry icons switch
                    ' to the failure image.
                    Me.aslGiftCardExpiry.Text = String.Format("Expires: {0:d}", gcCard.Expiry.Value)
                    Me.lblCardExpiry.Text = gcCard.Expiry.Value.ToString("ddd, dd MMM yyyy")
                    Me.pbCardExpiry.Image = My.Resources.TransactionFailed
                    Me.lblCardExpiryStatus.Text = "EXPIRED"
                    Me.pbCardExpiryStatus.Image = My.Resources.TransactionFailed
                End If
            Else
                ' A card with no expiry date gets success images in both expiry indicators.
                Me.aslGiftCardExpiry.Text = "(no expiry)"
                Me.lblCardExpiry.Text = "N/A"
                Me.pbCardExpiry.Image = My.Resources.TransactionSuccess
                Me.lblCardExpiryStatus.Text = "Does not expire"
                Me.pbCardExpiryStatus.Image = My.Resources.TransactionSuccess
            End If
        Else
            ' With no card, the detail labels are emptied and their images removed, while the
            ' balance and expiry fields show "???".
            Me.aslGiftCardCode.Text = String.Empty
            Me.lblCardStatus.Text = "Not found"
            Me.pbCardStatus.Image = My.Resources.TransactionFailed
            Me.aslGiftCardBalance.Text = "???"
            Me.lblCardBalance.Text = String.Empty
            Me.pbCardBalance.Image = Nothing
            Me.aslGiftCardExpiry.Text = "???"
            Me.lblCardExpiry.Text = String.Empty
            Me.pbCardExpiry.Image = Nothing
            Me.lblCardExpiryStatus.Text = String.Empty
            Me.pbCardExpiryStatus.Image = Nothing
        End If
    End Sub
End Class
