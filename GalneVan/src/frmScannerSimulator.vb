''' <summary>
''' Windows form that builds barcode text from user input and raises OnScan with it. The TextChanged
''' handlers check the inputs and enable a scan button only when they are valid. While checking,
''' they store the parsed numbers in the private fields. The click handlers then read those fields,
''' so they depend on the validation having run after the last edit.
''' </summary>
Public Class frmScannerSimulator
#Region "Events"
  'OnScan(Barcode)
  Public Event OnScan(ByVal strBarcode As String)
#End Region

#Region "Private Members"
  ''' <summary>
  ''' Set by Ean13Var_TextChanged's TryParse and read by butEan13Var5Scan_Click; its value counts
  ''' only while the scan button is enabled.
  ''' </summary>
  Private m_decEAN13Price As Decimal
  Private m_decEan128Weight As Decimal
  Private m_decEan128Price As Decimal
#End Region

#Region "Private Methods"
  Private Sub Ean13Var_TextChanged(sender As Object, e As EventArgs) Handles txtEan13VarPrice.TextChanged, txtEan13VarCode.TextChanged
    ' The Like pattern matches when any character is not a digit, which disables the button; an
    ' empty code matches nothing and falls to the Else branch.
    If txtEan13VarCode.Text Like "*[!0-9]*" Then
      butEan13VarScan.Enabled = False
    ElseIf txtEan13VarCode.Text.Length = 6 Then
      ' A 6-digit code allows prices up to 999.99, while a 7-digit code allows only up to 99.99.
      butEan13VarScan.Enabled = Decimal.TryParse(txtEan13VarPrice.Text, m_decEAN13Price) AndAlso m_decEAN13Price >= 0 AndAlso m_decEAN13Price <= 999.99D
    ElseIf txtEan13VarCode.Text.Length = 7 Then
      butEan13VarScan.Enabled = Decimal.TryParse(txtEan13VarPrice.Text, m_decEAN13Price) AndAlso m_decEAN13Price >= 0 AndAlso m_decEAN13Price <= 99.99D
    Else
      butEan13VarScan.Enabled = False
    End If
  End Sub

  Private Sub Ean128_TextChanged(sender As Object, e As EventArgs) Handles txtEan128Code.TextChanged, txtEan128Weight.TextChanged, txtEan128Price.TextChanged, txtEan128Serial.TextChanged, cbEan128Weight.CheckedChanged, cbEan128Serial.CheckedChanged, cbEan128Price.CheckedChanged
    ' The code must be 12 to 14 digits, and each checked option must parse or be non-empty;
    ' unchecked options are ignored.
    butEan128Scan.Enabled = txtEan128Code.Text.Length >= 12 AndAlso txtEan128Code.Text.Length <= 14 AndAlso Not (txtEan128Code.Text Like "*[!0-9]*") AndAlso (Not cbEan128Weight.Checked OrElse Decimal.TryParse(txtEan128Weight.Text, m_decEan128Weight)) AndAlso (Not cbEan128Price.Checked OrElse Decimal.TryParse(txtEan128Price.Text, m_decEan128Price)) AndAlso (Not cbEan128Serial.Checked OrElse txtEan128Serial.Text.Length > 0)
  End Sub


  Private Sub butRawScan_Click(sender As Object, e As EventArgs) Handles butRawScan.Click
    RaiseEvent OnScan(txtRaw.Text)
  End Sub

  Private Sub butEan13Var5Scan_Click(sender As Object, e As EventArgs) Handles butEan13VarScan.Click
    If txtEan13VarCode.Text.Length = 6 Then
      RaiseEvent OnScan(EANFunctions.BuildEAN13Varialbe5Digit(txtEan13VarCode.Text, m_decEAN13Price))
    ElseIf txtEan13VarCode.Text.Length = 7 Then
      RaiseEvent OnScan(EANFunctions.BuildEAN13Varialbe4Digit(txtEan13VarCode.Text, m_decEAN13Price))
    End If
  End Sub

  Private Sub butEan128Scan_Click(sender As Object, e As EventArgs) Handles butEan128Scan.Click
    Dim dqty As Decimal?
    Dim dprc As Decimal?
    Dim serial As String = Nothing

    ' Unchecked options leave the nullable Nothing, so BuildEAN128 receives no value for them.
    If cbEan128Weight.Checked Then dqty = m_decEan128Weight
    If cbEan128Price.Checked Then dprc = m_decEan128Price
    If cbEan128Serial.Checked Then serial = txtEan128Serial.Text

    ' Only Item1 of the tuple returned by BuildEAN128 is raised as the barcode.
    RaiseEvent OnScan(EANFunctions.BuildEAN128(txtEan128Code.Text, Nothing, Nothing, serial, Nothing, Nothing, dqty, dprc).Item1)
  End Sub
#End Region
End Class
