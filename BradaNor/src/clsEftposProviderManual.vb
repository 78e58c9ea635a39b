''' <summary>
''' A standalone terminal that the till does not talk to: the operator keys the amount into the
''' terminal and confirms its outcome on screen. The terminal prints its own receipts.
''' </summary>
Public Class clsEftposProviderManual
    Inherits clsEftposProviderBase

    Private Function Ask(strQuestion As String) As Boolean
        Using frm As New frmEftposQuestion(strQuestion, New List(Of String) From {"YES", "NO"})
            frm.ClientSize = New Size(442, 166)
            frm.ShowDialog(ActiveDialog)
            Return frm.Response = "YES"
        End Using
    End Function

    Friend Overrides Sub StartTransaction(intType As TransactionType, decAmount As Decimal, decCashOut As Decimal, blnIsMoto As Boolean)
        ' One line: the question's label shows no second line. The dialog behind it shows the amounts.
        Dim blnApproved As Boolean = Ask("Approved on the EFTPOS terminal?")
        ReportComplete(intType, blnApproved, If(blnApproved, "Approved", "Declined"), decAmount, decCashOut, "", "")
    End Sub

    Friend Overrides Sub StartSettlement()
        Dim blnSettled As Boolean = Ask("Settled on the EFTPOS terminal?")
        ReportComplete(TransactionType.Settlement, blnSettled, If(blnSettled, "Settled", "Settlement failed"), 0, 0, "", "")
    End Sub

    ''' <summary>The till can't read a standalone terminal's last transaction; the operator checks it there.</summary>
    Friend Overrides Sub StartRecovery(strLastTransactionRef As String)
        ReportError("Check the last transaction on the EFTPOS terminal and tender again if it was not approved.")
    End Sub

    ''' <summary>Nothing runs on the till while the operator uses the terminal.</summary>
    Friend Overrides Sub CancelTransaction()
    End Sub

    Public Overrides Sub ShowControlPanel(owner As IWin32Window)
        MessageBox.Show(owner, "The EFTPOS terminal is set up on the terminal itself.", "EFTPOS", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
End Class
