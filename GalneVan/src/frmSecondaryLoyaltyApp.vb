''' <summary>
''' Shows a QR code built from a loyalty token, with an earn or pay caption and a line giving the
''' amount. The constructor stores its arguments in properties, and the Load handler reads them, so
''' property changes made before the form loads are what it displays.
''' </summary>
Public Class frmSecondaryLoyaltyApp

    Property IsEarn As Boolean
    Property Token As String
    Property DollarTotal As Decimal
    Property Points As Decimal

    Public Sub New(ByVal blnIsEarn As Boolean, ByVal strToken As String, ByVal decDollarTotal As Decimal, ByVal decPoints As Decimal)
        MyBase.New()
        InitializeComponent()
        Me.IsEarn = blnIsEarn
        Me.Token = strToken
        Me.DollarTotal = decDollarTotal
        Me.Points = decPoints
    End Sub

    Private Sub frmSecondaryIdle_Load(sender As Object, e As EventArgs) Handles Me.Load
        If IsEarn Then
            qcdCode.QrCodeData = Token
            lblCaption.Text = "Scan this QR code with Loyalty app to earn your points*."
            ' C2 formats the dollar total as currency with two decimals, and N0 rounds the points
            ' to a whole number with group separators, for example 1234.6 becomes "1,235" under
            ' en-US.
            lblPayment.Text = $"You spent {DollarTotal:C2}, and earned {Points:N0} points*."
        Else
            qcdCode.QrCodeData = Token
            lblCaption.Text = $"Scan this QR code with Loyalty app to pay for your purchase."
            lblPayment.Text = $"You are spending {DollarTotal:C2}, totalling {Points:N0} points*."
        End If
    End Sub

End Class
