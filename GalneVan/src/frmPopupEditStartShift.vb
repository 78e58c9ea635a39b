Imports Valtatia.Logging

''' <summary>
''' Popup that edits the cash float of the shift in ShiftID and returns OK only after saving.
''' </summary>
Public Class frmPopupEditStartShift
    'ShiftID is an input parameter that must be defined prior to calling Show()
    Public Property ShiftID As Long

    'The store payment record for the start-of-shift cash float
    Private m_sspShiftPayment As DbPcsSalesShiftPayment

    Private Async Sub frmPopupEditStartShift_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            Enabled = False
            modGlobals.g_objDisplayManager.CheckFormBounds(Me)

            'Load the start-of-shift cash float record
            If Not Await LoadShiftFloat() Then
                MessageBox.Show(Me, "There was a problem loading the start-shift record. Shift may not exist or may not have a cash float.", "Shift Load Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                DialogResult = Windows.Forms.DialogResult.Cancel
                Close()
                Exit Sub
            End If

            'Load the form with the current start-float amount from the database
            atmManager.EnrolledTextboxes.AddRange(New TextBox() {txtAmount})
            atmManager.ActiveTextbox = txtAmount
            ' Shown in the current culture's currency format with two decimals.
            txtAmount.Text = m_sspShiftPayment.fldSalesShiftPaymentAmount.ToString("C2")
            txtAmount.SelectAll()
        Catch ex As Exception
            HandleRecoverableError(ex)
            DialogResult = Windows.Forms.DialogResult.Cancel
            Close()
        Finally
            Enabled = True
        End Try
    End Sub

    Private Async Sub atmManager_EnterChainEndReached(sender As Object, e As EventArgs) Handles atmManager.EnterChainEndReached
        Try
            ' Disabled while awaiting so a second Enter cannot start another save; Finally
            ' re-enables it.
            Enabled = False

            'When the user presses Enter or "Ok" from the end of the cash-float entry chain
            If IsNumeric(txtAmount.Text) Then
                Dim decResult As Decimal
                ' Currency style with the current culture reads back the "C2" text set on load, so
                ' e.g. "$1,234.50" parses to 1234.50; a failed parse leaves the dialog open.
                If Decimal.TryParse(txtAmount.Text, System.Globalization.NumberStyles.Currency, Nothing, decResult) Then

                    'Save the new cash float to the database
                    Await SaveShiftFloat(decResult)
                    ' Only reached after the save completes; on a modal dialog this closes it with
                    ' OK, while a failed save leaves it open.
                    DialogResult = Windows.Forms.DialogResult.OK
                End If
            Else
                'The text in the amount textbox was not numeric
                txtAmount.BackColor = Color.Red
                Beep()
            End If
        Catch ex As Exception
            HandleRecoverableError(ex)
        Finally
            Enabled = True
        End Try
    End Sub

    Private Async Function LoadShiftFloat() As Task(Of Boolean)
        Using sqlConn As New SqlClient.SqlConnection(g_strConnectionString)
            Await sqlConn.OpenAsync()

            'Load the sales-shift record
            Dim dspSalesShift = Await DbPcsSalesShift.LoadByIDAsync(ShiftID, sqlConn, Nothing)
            If dspSalesShift Is Nothing Then Return False

            'Retrieve the database record that tags payments as being "Cash"
            Dim dpCash As DbPcsPayment = Nothing
            For Each p As DbPcsPayment In Await DbPcsPayment.LoadAllAsync(sqlConn, Nothing)
                ' Case-insensitive match; the first payment type described as CASH is used.
                If p.fldPaymentDescription.Equals("CASH", StringComparison.OrdinalIgnoreCase) Then
                    dpCash = p
                    Exit For
                End If
            Next

            'Load the start-of-shift float record from the sales-shift payment table
            m_sspShiftPayment = Await DbPcsSalesShiftPayment.LoadBySalesShiftIDPaymentIDAsync(ShiftID, dpCash.fldPaymentID, sqlConn, Nothing)
            ' Returning inside Using still disposes the connection.
            If m_sspShiftPayment Is Nothing Then Return False

            sqlConn.Close()
        End Using

        'The cash float was loaded successfully
        Return True
    End Function

    ''' <summary>
    ''' Logs the old amount before it is overwritten; the log entry and the changed in-memory amount
    ''' remain even if the save fails.
    ''' </summary>
    Private Async Function SaveShiftFloat(decNewCashFloat As Decimal) As Task
        'Log the mutation
        Log.LogInfo("Shift", $"Changing start-shift cash float for ShiftID {ShiftID} from {m_sspShiftPayment.fldSalesShiftPaymentAmount:C2} to {decNewCashFloat:C2}")

        'Update the in-memory object
        m_sspShiftPayment.fldSalesShiftPaymentAmount = decNewCashFloat

        Using sqlConn As New SqlClient.SqlConnection(g_strConnectionString)
            Await sqlConn.OpenAsync()

            'Save to the database
            Await m_sspShiftPayment.SaveAsync(sqlConn, Nothing)

            sqlConn.Close()
        End Using
    End Function
End Class
