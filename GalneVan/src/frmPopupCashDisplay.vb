''' <summary>
''' Shows the cashier one cash amount to hand over after a tender (change, a cash refund or EFTPOS
''' cash out) until it is acknowledged.
''' </summary>
Public Class frmPopupCashDisplay

    Public Sub New(ByVal strTitle As String, ByVal decAmount As Decimal)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        lblTitle.Text = strTitle
        ' A refund arrives negative and is shown as the amount to hand over.
        lblAmount.Text = Math.Abs(decAmount).ToString("C2")
    End Sub

    Private Sub frmPopupCashDisplay_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        g_objDisplayManager.CheckFormBounds(Me)
    End Sub

End Class
