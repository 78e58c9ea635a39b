Imports System.ComponentModel

Public Class frmPopupSelectPaymentsTransaction
    Private m_lngSaleID As Long
    Private m_blDisplay As BindingList(Of DisplayModel)
    Private m_pptSelectedTransaction As DbPcsPosPaymentsTransaction
    Private m_strSelectedPaymentTypeName As String
    Private WithEvents m_objEFTPOS As BradaNor.IEftposProvider
    Private m_strLastEftposReceipt As String   ' The contents of the last receipt generated for a SALE eftpos event

    Public Sub New(lngSaleID As Long)
        InitializeComponent()
        ' The sale ID selects the rows to list and is written onto each reversal row.
        m_lngSaleID = lngSaleID
    End Sub

    ''' <summary>
    ''' Maps PaymentID to description only for payment methods whose process is "EFT", compared
    ''' without case. Dictionary.Add throws if two such methods share an ID.
    ''' </summary>
    Private Function GetEftposTypesDictionary(scConnection As SqlClient.SqlConnection) As Dictionary(Of Integer, String)
        Dim dicEftposTypes As New Dictionary(Of Integer, String)

        ' Get all the Payment Methods, so that we can get the PaymentTypeID for a given EFTPOS type.
        ' This will be used when recording Eftpos Payments and Refunds.

        ' Filter the Payment Methods to EFTPOS only, and create a Dictionary<PaymentTypeID, Description>
        ' The Dictionary will be used to find the EFTPOS type (ie: Visa, Mastercard, etc.) for a given PaymentTypeID.

        For Each pmPayment As DbPcsPayment In DbPcsPayment.LoadAll(scConnection, Nothing)
            ' Ensure it is an 'EFTPOS' payment method
            If pmPayment.fldPaymentProcess.Equals("EFT", StringComparison.OrdinalIgnoreCase) Then
                ' This is an EFTPOS payment, so add it to the dictionary
                dicEftposTypes.Add(pmPayment.fldPaymentID, pmPayment.fldPaymentDescription)
            End If
        Next
        Return dicEftposTypes
    End Function

    Private Sub frmPopupSelectPaymentsTransaction_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Using trace As New TraceObject()
            ' Assigning the WithEvents field hooks PrintReceipt and TransactionBegin. This must
            ' happen before any terminal call, or the receipt and recovery settings are not
            ' captured.
            m_objEFTPOS = g_objEFTPOS
            g_objDisplayManager.CheckFormBounds(Me)
            Try

                PopulateTransactions()

            Catch ex As Exception
                ' Load errors are traced and reported. The dialog still opens, and Reverse stays disabled
                ' because the designer starts it that way.
                trace.Exception(ex)
                MsgBox("The payments for this sale could not be loaded." & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "Payments")
            End Try
        End Using
    End Sub

    Private Sub frmPopupSelectPaymentsTransaction_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Unhook the terminal events so the shared terminal does not keep this form alive.
        m_objEFTPOS = Nothing
    End Sub

    Private Sub frmPopupSelectPaymentsTransaction_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        ' Hook the terminal events again if this form is shown after being closed.
        If Visible AndAlso m_objEFTPOS Is Nothing Then
            m_objEFTPOS = g_objEFTPOS
        End If
    End Sub

    Private Sub m_objEFTPOS_PrintReceipt(sender As Object, e As BradaNor.PrintReceiptEventArgs) Handles m_objEFTPOS.PrintReceipt
        ' Get the receipt lines.
        ' Trim the line termination chanacters from the lines
        Dim arrReceipt As New List(Of String)  ' To store the receipt lines
        ' Splitting on LF and stripping CR lets LF and CRLF receipts both rejoin as CRLF lines.
        For Each strLine As String In e.Receipt.Split(vbLf)
            arrReceipt.Add(strLine.Replace(vbCr, ""))  ' Remove the CR character (if any) from the end of the line
        Next
        ' Only Sale receipts are kept; every other receipt type is ignored.
        Select Case e.Type

            Case BradaNor.ReceiptType.Sale
                ' Store the Sale receipt for inclusion in the Payments Transaction record
                m_strLastEftposReceipt = String.Join(vbCrLf, arrReceipt)

        End Select
    End Sub

    Private Sub m_objEFTPOS_TransactionBegin(sender As Object, e As BradaNor.TransactionBeginEventArgs) Handles m_objEFTPOS.TransactionBegin

        ' Store the eftpos transaction first
        Settings.InEftpos = True
        ' Clearing the reference stops a reference from an earlier transaction being taken for
        ' this one.
        Settings.InEftposLastTransactionRef = String.Empty
        Settings.InEftposAmount = e.Amount
        Settings.InEftposCash = e.CashOut

        ' Save settings here so that even if transaction fails we recover
        Settings.SaveSettings()
    End Sub
    Private Sub PopulateTransactions()

        Using traceObject As New TraceObject

            Dim dicEftposTypes As New Dictionary(Of Integer, String)
            Dim lstPpt As List(Of DbPcsPosPaymentsTransaction)
            Dim lstDisplay As New List(Of DisplayModel)

            Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                scConnection.Open()

                ' Loads this sale's payment rows; the two False arguments are filters on the
                ' reversed and reversal flags.
                lstPpt = DbPcsPosPaymentsTransaction.LoadBySaleIDReversedReversal(m_lngSaleID, False, False, scConnection, Nothing)
                dicEftposTypes = GetEftposTypesDictionary(scConnection)
                scConnection.Close()
            End Using

            ' Remove the non-EFTPOS paymets from the list
            lstPpt.RemoveAll(Function(ppt As DbPcsPosPaymentsTransaction) Not dicEftposTypes.ContainsKey(ppt.TransactionPaymentID))

            For Each pptTransaction As DbPcsPosPaymentsTransaction In lstPpt
                If dicEftposTypes.ContainsKey(pptTransaction.TransactionPaymentID) Then
                    lstDisplay.Add(New DisplayModel(pptTransaction, dicEftposTypes(pptTransaction.TransactionPaymentID)))
                End If
            Next

            m_blDisplay = New BindingList(Of DisplayModel)(lstDisplay)
            dgvTransactions.DataSource = m_blDisplay
            ' Reverse is enabled only when at least one EFTPOS row is listed.
            butReverse.Enabled = m_blDisplay.Count > 0
        End Using
    End Sub

    Private Sub dgvTransactions_RowStateChanged(sender As System.Object, e As System.Windows.Forms.DataGridViewRowStateChangedEventArgs) Handles dgvTransactions.RowStateChanged
        ' This event fires for many row state changes. Only changes that include the Selected flag
        ' update the selection.
        If e.StateChanged And DataGridViewElementStates.Selected Then
            Dim tm As DisplayModel
            tm = TryCast(e.Row.DataBoundItem, DisplayModel)

            If tm IsNot Nothing Then
                m_pptSelectedTransaction = tm.Transaction
                m_strSelectedPaymentTypeName = tm.PaymentType
                butReverse.Enabled = True
            Else
                ' A row without a DisplayModel cannot be reversed.
                butReverse.Enabled = False
            End If

        End If

    End Sub


    Private Function PerformEftpos(strPaymentType As String) As Boolean
        Using traceObject As New TraceObject()

            ' A non-negative total (amount plus cash-out) means an ordinary payment, reversed with
            ' a refund. A negative total means the original was itself a refund, so it is reversed
            ' with a sale of the negated amounts.
            If m_pptSelectedTransaction.TransactionAmount + m_pptSelectedTransaction.TransactionAmount2.GetValueOrDefault >= 0 Then
                m_objEFTPOS.Prompt = strPaymentType & " Reversal"
                m_objEFTPOS.AllowAmount = False
                m_objEFTPOS.AllowCashOut = True
                ' The limits passed to the provider are the original amount and cash-out.
                m_objEFTPOS.MaxAmount = m_pptSelectedTransaction.TransactionAmount
                m_objEFTPOS.MaxCashOut = m_pptSelectedTransaction.TransactionAmount2.GetValueOrDefault  ' Define the limit for the CashOut value

                ' Erase the receipts before calling the Sale, so we can detect when a new receipt is returned
                ' If there is a receipt after the Sale has completed, we know the event was successful, even if it may have returned a FAILED status
                m_strLastEftposReceipt = Nothing

                ' Any status other than Succeeded returns False and writes nothing to the
                ' database.
                If m_objEFTPOS.PerformRefund(Me, m_pptSelectedTransaction.TransactionAmount, m_pptSelectedTransaction.TransactionAmount2.GetValueOrDefault, False).Result = BradaNor.TransactionStatus.Succeeded Then

                    ' The transaction succeded
                    Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                        scConnection.Open()

                        ' Save the transaction record
                        Using scTransaction As SqlClient.SqlTransaction = scConnection.BeginTransaction
                            ' Write a paymenet record for the reversal
                            Dim pptTransaction As New DbPcsPosPaymentsTransaction With {.TransactionGuid = Guid.NewGuid, .TransactionSaleID = m_lngSaleID, .TransactionPaymentID = m_pptSelectedTransaction.TransactionPaymentID, .TransactionAmount = -m_objEFTPOS.Amount, .TransactionAmount2 = -m_objEFTPOS.CashOut, .TransactonReceipt = m_strLastEftposReceipt, .TransactionRef = m_objEFTPOS.TransactionReference, .TransactionAuthNo = m_objEFTPOS.TransactionAuth, .TransactionTimestamp = DateTime.Now, .TransactionReversed = False, .TransactionReversal = True, .TransactionReversalOf = m_pptSelectedTransaction.TransactionGuid, .TransactionAmountRounded = -m_objEFTPOS.Amount}
                            ' Both saves share one SQL transaction. If either throws, the Using
                            ' block disposes it without committing, so no reversal row is kept
                            ' without the original also being marked.
                            pptTransaction.Save(scConnection, scTransaction)

                            ' Mark the reversed transaciton as reversed
                            m_pptSelectedTransaction.TransactionReversed = True
                            m_pptSelectedTransaction.Save(scConnection, scTransaction)

                            ' Erase the eftpos receipt so that it is not available for printing
                            m_strLastEftposReceipt = Nothing

                            ' Commit the transaction
                            scTransaction.Commit()
                        End Using
                        scConnection.Close()
                    End Using

                    ' Return a successful reversal
                    Return True

                End If

                ' if the transacion failed then return false
                Return False

            Else
                ' deal with abnormal refund, where Purchase Amount < 0  

                ' We don't need to prompt for amount, because the Transaction Timeline has already been completed
                m_objEFTPOS.Prompt = strPaymentType & " Reversal"
                m_objEFTPOS.AllowAmount = False
                m_objEFTPOS.AllowCashOut = False
                ' Negating the negative originals gives positive limits. For example, an amount of
                ' -30 gives a limit of 30.
                m_objEFTPOS.MaxAmount = -m_pptSelectedTransaction.TransactionAmount
                m_objEFTPOS.MaxCashOut = -m_pptSelectedTransaction.TransactionAmount2.GetValueOrDefault

                ' Erase the receipts before calling the Sale, so we can detect when a new receipt is returned
                ' If there is a receipt after the Sale has completed, we know the event was successful, even if it may have returned a FAILED status
                m_strLastEftposReceipt = Nothing

                If m_objEFTPOS.PerformSale(Me, -m_pptSelectedTransaction.TransactionAmount, -m_pptSelectedTransaction.TransactionAmount2.GetValueOrDefault, False).Result = BradaNor.TransactionStatus.Succeeded Then

                    ' The transaction succeded
                    Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                        scConnection.Open()

                        ' Save the transaction record
                        Using scTransaction As SqlClient.SqlTransaction = scConnection.BeginTransaction
                            ' Write a paymenet record for the reversal
                            Dim pptTransaction As New DbPcsPosPaymentsTransaction With {.TransactionGuid = Guid.NewGuid, .TransactionSaleID = m_lngSaleID, .TransactionPaymentID = m_pptSelectedTransaction.TransactionPaymentID, .TransactionAmount = m_objEFTPOS.Amount, .TransactionAmount2 = m_objEFTPOS.CashOut, .TransactonReceipt = m_strLastEftposReceipt, .TransactionRef = m_objEFTPOS.TransactionReference, .TransactionAuthNo = m_objEFTPOS.TransactionAuth, .TransactionTimestamp = DateTime.Now, .TransactionReversed = False, .TransactionReversal = True, .TransactionReversalOf = m_pptSelectedTransaction.TransactionGuid, .TransactionAmountRounded = m_objEFTPOS.Amount}
                            pptTransaction.Save(scConnection, scTransaction)

                            ' Mark the reversed transaciton as reversed
                            m_pptSelectedTransaction.TransactionReversed = True
                            m_pptSelectedTransaction.Save(scConnection, scTransaction)

                            ' Commit the transaction
                            scTransaction.Commit()
                        End Using
                        scConnection.Close()
                    End Using

                    ' Return a successful reversal
                    Return True

                End If

                ' if the transacion failed then return false
                Return False

            End If

        End Using
    End Function

    ''' <summary>
    ''' On success the grid is reloaded, so the now-reversed row drops out of the list.
    ''' </summary>
    Private Sub butReverse_Click(sender As System.Object, e As System.EventArgs) Handles butReverse.Click
        Using traceObject As New TraceObject()
            ' perform the reversal
            If PerformEftpos(m_strSelectedPaymentTypeName) Then

                ' If the eftpos transaction is approved, then refresh the screen
                PopulateTransactions()

                ' If Cash Out was paid, or we have accepted the EFTPOS Cash Out setting, then open it.
                If m_objEFTPOS.CashOut > 0 OrElse Config.EFTNoKick = False Then
                    ' This is reached when cash was paid out or EFTNoKick is False. So the drawer
                    ' opens even for zero cash unless that setting is on. The loop retries only
                    ' while the cashier answers Yes.
                    Dim bolCashOpen As Boolean = PosHardware.KickCashDrawer

                    'Try to open Cash Drawer until it finally opens, or is cancelled by user.
                    Do Until bolCashOpen
                        If MsgBox("Cash drawer failed to open. Try again?", MsgBoxStyle.YesNo, "Cash Drawer") <> MsgBoxResult.Yes Then
                            Exit Do
                        End If
                        bolCashOpen = PosHardware.KickCashDrawer
                    Loop

                    ' Display a message advising how much cash
                    Using mbxCash As New frmPopupCashDisplay(If(m_pptSelectedTransaction.TransactionAmount2.GetValueOrDefault >= 0, "Cash Return", "Cash Out"), m_objEFTPOS.CashOut)
                        ' The label is chosen from the original row's cash sign, while the amount
                        ' shown is the terminal's reported cash-out.
                        mbxCash.ShowDialog(Me)
                    End Using
                End If
            End If
        End Using
    End Sub

    Private Class DisplayModel

        Sub New(pptTransaction As DbPcsPosPaymentsTransaction, strPaymentType As String)
            _TransactionGuid = pptTransaction.TransactionGuid
            ' A row with no timestamp throws here, since the value is read without a check.
            _TransactionTimestamp = pptTransaction.TransactionTimestamp.Value
            _PaymentType = strPaymentType
            _TransactionPaymentID = pptTransaction.TransactionPaymentID
            _TransactionAmount = pptTransaction.TransactionAmount
            ' Kept nullable so the Cash column stays blank when the original had no cash value.
            _TransactionAmount2 = pptTransaction.TransactionAmount2
            _TransactionRef = pptTransaction.TransactionRef
            _Transaction = pptTransaction
        End Sub

        Public ReadOnly Property TransactionGuid As Guid

        Public ReadOnly Property TransactionTimestamp As DateTime

        Public ReadOnly Property PaymentType As String

        Public ReadOnly Property TransactionPaymentID As Long

        Public ReadOnly Property TransactionAmount As Decimal

        Public ReadOnly Property TransactionAmount2 As Decimal?

        Public ReadOnly Property TransactionRef As String

        ''' <summary>
        ''' Hidden from binding so the grid does not generate a column for the whole record.
        ''' </summary>
        <ComponentModel.Browsable(False)>
        Public ReadOnly Property Transaction As DbPcsPosPaymentsTransaction
    End Class

End Class
