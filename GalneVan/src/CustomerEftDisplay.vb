''' <summary>
''' Shows a customer-facing view of an EFTPOS transaction by handling events from an
''' ApplicationMessager that is created when the control loads. The begin event shows the sale and
''' cash-out amounts as currency and resets the message, prompt updates replace the message text,
''' and success or failure sets the final message in green or red. The messenger is released when
''' the hosting form closes.
''' </summary>
Public Class CustomerEftDisplay

  Private WithEvents m_amMessenger As ApplicationMessager

  Private Sub CustomerEftDisplay_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    ' ParentForm must already be set at Load. This handler is what releases the messenger when the
    ' hosting form closes.
    AddHandler ParentForm.FormClosing, AddressOf ParentForm_FormClosing

    m_amMessenger = New ApplicationMessager
  End Sub
  Private Sub ParentForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs)
    RemoveHandler ParentForm.FormClosing, AddressOf ParentForm_FormClosing

    ' Assigning Nothing to a WithEvents field also unhooks every Handles-bound handler below, so
    ' no further EFT events reach this control.
    m_amMessenger = Nothing
  End Sub

  Private Sub m_amMessenger_EftposBegin(ByVal decSale As Decimal, ByVal decCash As Decimal) Handles m_amMessenger.EftposBegin
    aslSaleTotal.Text = decSale.ToString("C2")
    aslCashOut.Text = decCash.ToString("C2")
    aslMessage.Text = "EFT Starting"
    ' Resets the colour, which may still be green or red from a previous transaction's result.
    aslMessage.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
  End Sub
  Private Sub m_amMessenger_EftposPromptUpdated(ByVal astrPromptLines() As String) Handles m_amMessenger.EftposPromptUpdated
    ' A multi-line prompt is joined into the single message label, one prompt line per text line.
    aslMessage.Text = String.Join(vbNewLine, astrPromptLines)
    aslMessage.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
  End Sub
  Private Sub m_amMessenger_EftposSuccess(ByVal decSale As Decimal, ByVal decCash As Decimal) Handles m_amMessenger.EftposSuccess
    aslMessage.Text = "Success"
    aslMessage.ForeColor = Color.Green
  End Sub
  Private Sub m_amMessenger_EftposFailed(ByVal decSale As Decimal, ByVal decCash As Decimal, ByVal strErrorText As String) Handles m_amMessenger.EftposFailed
    aslMessage.Text = strErrorText
    aslMessage.ForeColor = Color.Red
  End Sub

End Class
