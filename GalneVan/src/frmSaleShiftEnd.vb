' Ends the current shift. On load it opens the cash drawer, retrying while the user agrees, then
' ends the shift at once with a zero float when no active cash payment method is found. Otherwise
' the user types the float out amount, and reaching the end of the entry chain ends the shift with
' that amount. Either path raises the shift-end notification, resets the global shift ID to -1 and
' shows the idle screen, while cancel returns to the sales screen.
Imports System.Data.SqlClient

Public Class frmSaleShiftEnd


    Private Sub frmSaleShiftEnd_Load(sender As Object, e As EventArgs) Handles Me.Load
        Using ttcTiming As New TraceObject
            atmManager.EnrolledTextboxes.AddRange(New TextBox() {txtFloatOut})
            atmManager.ActiveTextbox = txtFloatOut

            'open the till
            Dim blnKickSuccess As Boolean = PosHardware.KickCashDrawer()

            ' Declining a retry leaves the loop with the drawer still shut, and the shift-end
            ' procedure carries on regardless.
            While blnKickSuccess = False
                If MessageBox.Show(g_objDisplayManager.PrimaryForm, "Cash drawer failed to open. Try again?", "Cash Drawer Fail", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.Yes Then
                    blnKickSuccess = PosHardware.KickCashDrawer()
                Else
                    Exit While
                End If
            End While

            Dim blnEndShift As Boolean = False

            'proceed with end shift procedure
            Using sqlConnection As New SqlConnection(g_strConnectionString)
                sqlConnection.Open()

                'Check whether the cash payment method is active
                Dim cashPayment = DbPcsPayment.LoadByNameCIActive("CASH", sqlConnection, Nothing)

                If cashPayment Is Nothing Then
                    'End shift with amount zero and go to idle screen
                    EndShift(g_lngShiftID, 0, sqlConnection, Me)
                    blnEndShift = True
                End If

                sqlConnection.Close()
            End Using

            ' The notification reads the old shift ID, so it must run before the ID is reset to
            ' -1.
            If blnEndShift Then
                'Trigger ShiftEnd
                ApplicationMessager.OnShiftEnd(g_lngShiftID)
                g_lngShiftID = -1
                'return back to idle screen
                g_objDisplayManager.ShowPrimaryForm(New frmSaleTerminalIdle)
            End If
        End Using
    End Sub

    Private Sub atmManager_EnterChainEndReached(sender As Object, e As EventArgs) Handles atmManager.EnterChainEndReached
        Using ttcTiming As New TraceObject
            Dim decTotal As Decimal

            ' Currency style with no format provider uses the current culture and accepts symbols
            ' and group separators, so "$1,250.50" gives 1250.50 under a US culture; text that
            ' fails to parse beeps and refocuses without ending the shift.
            If Decimal.TryParse(txtFloatOut.Text, Globalization.NumberStyles.Currency, Nothing, decTotal) Then

                Using sqlConnection As New SqlConnection(g_strConnectionString)
                    sqlConnection.Open()

                    EndShift(g_lngShiftID, decTotal, sqlConnection, Me)

                    sqlConnection.Close()
                End Using

                'Trigger ShiftEnd
                ApplicationMessager.OnShiftEnd(g_lngShiftID)
                g_lngShiftID = -1
                'shift successfully ended, return back to idle screen
                g_objDisplayManager.ShowPrimaryForm(New frmSaleTerminalIdle)
            Else
                'invalid entry
                Beep()
                txtFloatOut.Focus()
            End If
        End Using
    End Sub

    Private Sub butCancel_Click(sender As Object, e As EventArgs) Handles butCancel.Click
        Using ttcTiming As New TraceObject
            'go back to sales screen
            g_objDisplayManager.ShowPrimaryForm(New frmSaleSalesScreen)
        End Using
    End Sub
End Class
