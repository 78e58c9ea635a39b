' Edits a signed cash adjustment in a popup dialog: the amount box holds the size, the two radio
' buttons hold the sign, and Value converts between them.
Imports System.Globalization

Public Class frmPopupCashAdjustment
    Public Property Value As Decimal
        Get
            Dim dCash As Decimal
            ' Text that fails to parse, or parses negative, gives 0; "$5.00" with return cash
            ' selected gives -5.
            If Decimal.TryParse(txtAmount.Text, NumberStyles.Currency, Nothing, dCash) AndAlso (dCash >= 0) Then
                If rbTakeCash.Checked Then
                    Return dCash
                Else
                    Return -dCash
                End If
            Else
                Return 0
            End If
        End Get
        Set(value As Decimal)
            ' Zero counts as taking cash.
            rbTakeCash.Checked = value >= 0
            rbReturnCash.Checked = Not rbTakeCash.Checked
            ' Shows only the magnitude as currency, because the sign lives in the radio buttons.
            txtAmount.Text = Math.Abs(value).ToString("C2")
            txtAmount.SelectAll()
        End Set
    End Property

    Private Sub frmPopupCashAdjustment_Load(sender As Object, e As EventArgs) Handles Me.Load
        Using tmTrace As New TraceObject
            g_objDisplayManager.CheckFormBounds(Me)

            atmManager.EnrolledTextboxes.AddRange(New TextBox() _
                {txtAmount})
            atmManager.ActiveTextbox = txtAmount
            txtAmount.SelectAll()
        End Using
    End Sub

    Private Sub atmManager_EnterChainEndReached(sender As Object, e As EventArgs) Handles atmManager.EnterChainEndReached
        Using tmTrace As New TraceObject
            ' Empty text closes with OK, and Value then reads 0.
            If IsNumeric(txtAmount.Text) OrElse txtAmount.Text.Length = 0 Then
                DialogResult = DialogResult.OK
            Else
                txtAmount.BackColor = Color.Red
                Beep()
            End If
        End Using
    End Sub
End Class
