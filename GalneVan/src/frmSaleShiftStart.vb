' Opens a sale shift and records its ID in g_lngShiftID. On load, if no active payment named CASH
' is found, a shift is opened at once with a zero float and the sales screen is shown. Otherwise
' the float box is prefilled from settings and waits for input. Reaching the end of the Enter
' chain parses the float, opens the shift with that amount, announces it and shows the sales
' screen that matches the sale mode.
Imports System.Data.SqlClient

Public Class frmSaleShiftStart

    Private Sub frmSaleShiftStart_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Using New TraceObject

            atmManager.EnrolledTextboxes.AddRange({txtFloatIn})
            atmManager.ActiveTextbox = txtFloatIn

            Dim blnIsOpeningShift As Boolean

            Using oconPCS As New SqlConnection(g_strConnectionString)

                oconPCS.Open()

                ' A Nothing result from the CASH lookup is the only case that opens a shift
                ' without asking for a float.
                If DbPcsPayment.LoadByNameCIActive("CASH", oconPCS, Nothing) Is Nothing Then
                    'open shift
                    g_lngShiftID = BusinessLogic.StartShift(0, oconPCS, Nothing)
                    blnIsOpeningShift = True
                End If

                oconPCS.Close()

            End Using

            ' The flag carries the decision out of the connection block, so the next screen is
            ' shown only after the connection is disposed.
            If blnIsOpeningShift Then
                ApplicationMessager.OnShiftOpen(g_lngShiftID)
                If Config.SaleMode = SaleModeEnum.Boutique Then
                    g_objDisplayManager.ShowPrimaryForm(New frmSaleSalesScreenMenuBegin)
                Else
                    g_objDisplayManager.ShowPrimaryForm(New frmSaleSalesScreen)
                End If
            Else
                LoadDefaultFloat()
            End If

        End Using

    End Sub

    Private Sub atmManager_EnterChainEndReached(sender As Object, e As EventArgs) Handles atmManager.EnterChainEndReached

        Using New TraceObject

            Dim dcmCashDrawerMoney As Decimal

            ' A Nothing provider means the current culture applies. Currency style accepts
            ' thousands separators, so "1,250.00" parses to 1250.
            If Decimal.TryParse(txtFloatIn.Text, Globalization.NumberStyles.Currency, Nothing, dcmCashDrawerMoney) Then

                Using oconPCS As New SqlConnection(g_strConnectionString)
                    oconPCS.Open()
                    g_lngShiftID = BusinessLogic.StartShift(dcmCashDrawerMoney, oconPCS, Nothing)
                    oconPCS.Close()
                End Using

                ApplicationMessager.OnShiftOpen(g_lngShiftID)

                If Config.SaleMode = SaleModeEnum.Boutique Then
                    g_objDisplayManager.ShowPrimaryForm(New frmSaleSalesScreenMenuBegin)
                Else
                    g_objDisplayManager.ShowPrimaryForm(New frmSaleSalesScreen)
                End If
            Else
                ' Unparsable text opens no shift; the float box is made active again for another
                ' attempt.
                Beep()
                atmManager.ActiveTextbox = txtFloatIn
            End If

        End Using
    End Sub

    Private Sub LoadDefaultFloat()
        Using Trace As New TraceObject

            Try

                If Settings.EnableDefaultFloat Then
                    ' N2 writes 150 as "150.00", which the Currency parse accepts back unchanged.
                    txtFloatIn.Text = Settings.DefaultFloat.ToString("N2")
                    ' Selecting the default lets the first keystroke replace it.
                    txtFloatIn.SelectAll()
                End If

            Catch ex As Exception
                ' Settings failures are only traced, which leaves the float box empty for manual
                ' entry.
                Trace.Exception(ex)
            End Try
        End Using
    End Sub

End Class
