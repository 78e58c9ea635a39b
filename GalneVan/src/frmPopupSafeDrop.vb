' A popup dialog that reads a currency amount from one text box, exposes it as a Decimal, and
' closes with OK only when the text parses as currency.
Imports System.Globalization
Imports System.Windows.Forms

Public Class frmPopupSafeDrop

    Public Property Value As Decimal
        Get
            Dim d As Decimal
            ' With no format provider the current culture is used, and unparseable text leaves d
            ' at zero, so the getter returns 0.
            Decimal.TryParse(txtAmount.Text, NumberStyles.Currency, Nothing, d)
            Return d
        End Get
        Set(value As Decimal)
            ' "C2" adds the culture's currency symbol and two decimals, for example 12.5 becomes
            ' "$12.50" in en-US, which NumberStyles.Currency can parse back.
            txtAmount.Text = value.ToString("C2")
        End Set
    End Property

    Private Sub frmPopupSafeDrop_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Using New TraceObject
            g_objDisplayManager.CheckFormBounds(Me)
            atmManager.EnrolledTextboxes.AddRange(New TextBox() {txtAmount})
            atmManager.ActiveTextbox = txtAmount
            txtAmount.SelectAll()
        End Using
    End Sub

    Private Sub atmManager_EnterChainEndReached(sender As Object, e As System.EventArgs) Handles atmManager.EnterChainEndReached
        Using New TraceObject
            ' Enter at the end of the chain goes through the same check as the OK button.
            butOK.PerformClick()
        End Using
    End Sub

    Private Sub butOK_Click(sender As Object, e As EventArgs) Handles butOK.Click
        Using New TraceObject
            Dim d As Decimal
            If Decimal.TryParse(txtAmount.Text, NumberStyles.Currency, Nothing, d) Then
                ' Text that won't parse leaves the dialog open.
                DialogResult = DialogResult.OK
            End If
        End Using
    End Sub
End Class
