' A popup dialog collects an invoice number, a weight and an amount, typed on the keypad or
' scanned. Entry moves from number to weight to amount: each step validates its own box, stores
' the parsed value in its field and moves focus on. After the amount, a fully valid form clicks
' Accept itself and closes with OK. Every text change revalidates all three boxes and enables or
' disables Accept. The caller reads the three read-only properties after OK.
Imports System.Globalization

Public Class frmPopupInvoice
    Private m_strNumber As String
    Private m_decWeight As Decimal
    Private m_decAmount As Decimal
    Public ReadOnly Property InvoiceNumber() As String
        Get
            Return m_strNumber
        End Get
    End Property
    Public ReadOnly Property InvocieWeight() As Decimal
        Get
            Return m_decWeight
        End Get
    End Property
    Public ReadOnly Property InvocieAmount() As Decimal
        Get
            Return m_decAmount
        End Get
    End Property

    ''' <summary>
    ''' Declared WithEvents so that m_srScan_OnScanEvent is attached. It is created in Load and
    ''' disposed in Closed.
    ''' </summary>
    Private WithEvents m_srScan As ScanReceiver
    Private Sub frmPopupProcessInvoice_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        g_objDisplayManager.CheckFormBounds(Me)

        atmManager.EnrolledTextboxes.AddRange(New TextBox() {txtNumber, txtWeight, txtAmount})
        ' Keypad Enter is routed by ActiveTextbox (see kpKeypad_InputEnter), so entry starts at
        ' the number.
        atmManager.ActiveTextbox = txtNumber

        m_srScan = New ScanReceiver
        m_srScan.Enabled = True
    End Sub
    Private Sub frmPopupInvoice_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        m_srScan.Dispose()
        m_srScan = Nothing
    End Sub
    Private Sub m_srScan_OnScanEvent(ByVal sender As Object, ByVal e As modPosEventArgs.ScannerEventArgs) Handles m_srScan.OnScanEvent
        ' A scan fills the number and then advances exactly as pressing Enter on the number box
        ' would.
        txtNumber.Text = e.ScannerData
        InvoiceNoEntered()
    End Sub
    Private Sub Textbox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNumber.TextChanged, txtWeight.TextChanged, txtAmount.TextChanged
        ValidateForm()
    End Sub
    Private Sub kpKeypad_InputEnter() Handles kpKeypad.InputEnter
        ' ActiveTextbox is set to Nothing once the amount completes the form, so later Enter
        ' presses do nothing.
        If atmManager.ActiveTextbox IsNot Nothing Then
            If atmManager.ActiveTextbox Is txtNumber Then
                InvoiceNoEntered()
            ElseIf atmManager.ActiveTextbox Is txtWeight Then
                WeightEntered()
            ElseIf atmManager.ActiveTextbox Is txtAmount Then
                AmountEntered()
            End If
        End If
    End Sub
    Private Sub butAccept_Click(sender As Object, e As EventArgs) Handles butAccept.Click
        If ValidateForm() = True Then
            DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub
    Private Sub InvoiceNoEntered()
        If Not ValidateInputNumberString(txtNumber.Text, m_strNumber) Then
            Beep()
            Exit Sub
        End If
        atmManager.ActiveTextbox = txtWeight
        txtWeight.Focus()
        txtWeight.SelectAll()
    End Sub
    Private Sub WeightEntered()
        ' A blank weight becomes "0.000", so Enter on an empty box accepts zero. Setting Text also
        ' raises TextChanged and revalidates the form.
        If atmManager.ActiveTextbox.Text.Length = 0 Then atmManager.ActiveTextbox.Text = Decimal.Zero.ToString("F3")
        If Not ValidateInputWeight(txtWeight.Text, m_decWeight) Then
            Beep()
            Exit Sub
        End If

        'Done
        txtWeight.Text = m_decWeight.ToString("F3")
        atmManager.ActiveTextbox = txtAmount
        txtAmount.Focus()
        txtAmount.SelectAll()
    End Sub
    Private Sub AmountEntered()
        ' The zero is formatted with the current culture's currency format, which
        ' ValidateInputCurrency parses back with that same culture.
        If atmManager.ActiveTextbox.Text.Length = 0 Then atmManager.ActiveTextbox.Text = Decimal.Zero.ToString("C2")
        If Not ValidateInputCurrency(txtAmount.Text, m_decAmount) Then
            Beep()
            Exit Sub
        End If

        'Done
        txtAmount.Text = m_decAmount.ToString("C2")
        If ValidateForm() Then
            atmManager.ActiveTextbox = Nothing
            butAccept.Focus()
            ' PerformClick runs butAccept_Click, which validates again before closing with OK.
            butAccept.PerformClick()
        End If
    End Sub
    Private Function ValidateInputCurrency(ByVal strAmount As String, ByRef decAmount As Decimal) As Boolean
        Try
            Dim decTemp As Decimal
            ' Negative values are rejected. The ByRef field is written only on success, so a
            ' failed parse keeps the previous value.
            Dim res As Boolean = Decimal.TryParse(strAmount, NumberStyles.Currency, Nothing, decTemp) AndAlso decTemp >= 0
            If res = True Then decAmount = decTemp
            Return res
        Catch ex As Exception
        End Try
        Return False
    End Function
    Private Function ValidateInputWeight(ByVal strAmount As String, ByRef decAmount As Decimal) As Boolean
        Try
            Dim decTemp As Decimal
            ' This uses the default number style, so a currency symbol makes the weight invalid.
            Dim res As Boolean = Decimal.TryParse(strAmount, decTemp) AndAlso decTemp >= 0
            If res = True Then decAmount = decTemp
            Return res
        Catch ex As Exception
        End Try
        Return False
    End Function
    Private Function ValidateInputNumberString(ByVal strAmount As String, ByRef strNumber As String) As Boolean
        Try
            ' IsNumeric accepts values such as "1e3", "12.5" and "-4", so these characters are
            ' excluded, while "1234" passes. The text is stored unconverted, which keeps leading
            ' zeros.
            Dim res As Boolean = IsNumeric(strAmount) AndAlso Not strAmount.Contains("e") AndAlso Not strAmount.Contains("E") AndAlso Not strAmount.Contains(".") AndAlso Not strAmount.Contains("-")
            If res = True Then strNumber = strAmount
            Return res
        Catch ex As Exception
        End Try
        Return False
    End Function
    Private Function ValidateForm() As Boolean
        ' And, not AndAlso, makes all three validators run, so each field is refreshed even when
        ' an earlier check fails.
        Dim result As Boolean = ValidateInputNumberString(txtNumber.Text, m_strNumber) And ValidateInputWeight(txtWeight.Text, m_decWeight) And ValidateInputCurrency(txtAmount.Text, m_decAmount)
        butAccept.Enabled = result
        Return result
    End Function
End Class
