' Builds a point-of-sale cash-flow dataset for one shift and shows it either in two grids or in a
' report viewer. GetPosCashflowDataset fills the Body table with that shift's sales and resolves
' their discount type, discount reason and operator names through lookup tables. It then spreads
' each payment transaction into per-sale payment-type columns. It also builds a single Footer row
' of totals, safe drops and expected till and EFTPOS figures. Both buttons call
' GetPosCashflowDataset with the shift number from nudShiftID, and they depend on the global
' connection string that the form's Load handler sets.
Imports System.Data.SqlClient
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports.Engine

Public Class frmReportTest

    Private Sub frmReportTest_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Overwrites the shared global connection string when the form loads, so every query in
        ' GetPosCashflowDataset opens against this server and catalog.
        g_strConnectionString = "Data Source=(local)\SQLEXPRESS12;Initial Catalog=PlantControlSystem_LandeNex;Integrated Security=False;User ID=sa;Password=YOUR_PASSWORD;Connect Timeout=5"
    End Sub

    Private Sub butGenerate_Click(sender As Object, e As EventArgs) Handles butGenerate.Click
        ' Binds the Body and Footer tables to two grids so the raw dataset can be inspected
        ' without the report.
        Dim ds As dsPosCashflow = GetPosCashflowDataset(nudShiftID.Value)
        dgvData.DataSource = ds.Body
        dgvFooter.DataSource = ds.Footer
    End Sub

    Private Sub butReport_Click(sender As Object, e As EventArgs) Handles butReport.Click
        Dim rpt As ReportDocument = New rptPosShiftCashFlow
        rpt.SetDataSource(GetPosCashflowDataset(nudShiftID.Value))
        ' Keeps the previously shown report so it can be closed and disposed only after the viewer
        ' has switched to the new one, which stops the viewer from pointing at a disposed
        ' document.
        Dim oldRpt As ReportDocument = TryCast(crvViewer.ReportSource, ReportDocument)
        crvViewer.ReportSource = rpt
        If oldRpt IsNot Nothing Then
            oldRpt.Close()
            oldRpt.Dispose()
        End If
    End Sub

    Private Function GetPosCashflowDataset(intShiftID As Integer) As dsPosCashflow
        ' Create new instance of POS cashflow dataset.
        Dim ds As dsPosCashflow = New dsPosCashflow()
        ' Store lookup values as dictionary.
        Dim lookup As New Dictionary(Of Integer, String)
        ' Running footer total per payment ID, filled only for active payment types whose
        ' description is in payNames.
        Dim amount As New Dictionary(Of Integer, Decimal)
        ' Get sales of current shift.
        intShiftID = nudShiftID.Value
        Dim text As String
        ' Both CHEQUE and CHECK are listed so either spelling of the description gets a footer
        ' entry; the Select Case blocks below match the same five names.
        Dim payNames As New List(Of String) From {"CASH", "EFTPOS", "CHEQUE", "CHECK", "ACCOUNT"}


        Using cn As New SqlConnection(g_strConnectionString)
            ' Get list of payment types
            Using dtPayments As clsDbPayments.clsDtPayments = clsDbPayments.GetDataTable(cn)
                Using dt As New DataTable
                    ' Get each sale for the given shift ID.
                    text = "SELECT [fldSaleID], [fldSaleDateTime], [fldSaleMoneyReceived], [fldSaleDiscount], [fldDiscountTypeID]" &
        ", [fldDiscountResonID], [fldSaleMarkDown], [fldSaleComputerName], [fldSaleGrandTotalEx], [fldOperatorCode]" &
        ", [fldSaleTaxTotal] FROM [Sales] WHERE [fldSalesShiftID] = @ShiftID;"
                    Using cmd As New SqlCommand(text, cn)
                        cmd.Parameters.Add("@ShiftID", SqlDbType.Int).Value = intShiftID
                        Using adpt As New SqlDataAdapter(cmd)
                            ' Fills the typed Body table directly, so each selected column lands
                            ' in the Body column of the same name.
                            adpt.Fill(ds.Body)
                        End Using
                    End Using
                    ' Add discount row types.
                    lookup.Clear()
                    Using dtDiscountTypes As clsDbDiscountType.clsDtDiscountType = clsDbDiscountType.GetDataTable(cn)
                        For Each voDiscType As clsDbDiscountType.clsDrDiscountType In dtDiscountTypes.Rows
                            ' Dictionary.Add throws if two discount types share an ID.
                            lookup.Add(voDiscType.fldDiscountTypeID, voDiscType.fldDiscountTypeDescription)
                        Next
                    End Using
                    ' Lookup description for discount type ID.
                    For Each drv As dsPosCashflow.BodyRow In ds.Body.Rows
                        ' Indexing the dictionary throws KeyNotFoundException when a sale's
                        ' discount type ID has no matching row, so every sale must reference an
                        ' existing type.
                        drv.DiscountType = lookup(drv.fldDiscountTypeID)
                    Next
                    ' Add discount reason.
                    lookup.Clear()
                    Using dtDiscountReason As clsDbDiscountReason.clsDtDiscountReason = clsDbDiscountReason.GetDataTable(cn)
                        For Each voDiscReas As clsDbDiscountReason.clsDrDiscountReason In dtDiscountReason.Rows
                            lookup.Add(voDiscReas.fldDiscountResonID, voDiscReas.fldDiscountResonDescription)
                        Next
                    End Using
                    ' Lookup description for discount reason ID.
                    For Each drv As dsPosCashflow.BodyRow In ds.Body.Rows
                        ' Same rule as for discount types: each sale's reason ID must exist in the
                        ' discount reason table.
                        drv.DiscountReason = lookup(drv.fldDiscountResonID)
                    Next
                    ' Add operator name.
                    lookup.Clear()
                    Using dtOperator As clsDbOperator.clsDtOperator = clsDbOperator.GetDataTable(cn)
                        For Each voOp As clsDbOperator.clsDrOperator In dtOperator.Rows
                            lookup.Add(voOp.fldOperatorCode, voOp.fldOperatorName)
                        Next
                    End Using
                    ' Lookup operator name for operator code.
                    For Each drv As dsPosCashflow.BodyRow In ds.Body.Rows
                        ' Each sale's operator code must exist in the operator table, or the
                        ' lookup throws.
                        drv.OperatorName = lookup(drv.fldOperatorCode)
                    Next


                    ' Populate columns.
                    ' Querys for payments to current sales.
                    text = "SELECT ppt.[TransactionSaleID], ppt.[TransactionPaymentID], ppt.[TransactionAmount], ppt.[TransactionAmount2]" &
        " FROM [PosPaymentsTransaction] ppt INNER JOIN [Sales] s ON ppt.[TransactionSaleID] = s.[fldSaleID]" &
        " WHERE s.[fldSalesShiftID] = @ShiftID;"
                    Using cmd As New SqlCommand(text, cn)
                        cmd.Parameters.Add("@ShiftID", SqlDbType.Int).Value = intShiftID
                        Using adpt As New SqlDataAdapter(cmd)
                            ' Holds every payment transaction for the shift's sales, across all
                            ' sales, and is filtered per sale further down.
                            adpt.Fill(dt)
                        End Using
                    End Using
                    ' Add unlisted payment type as inactive payment type.
                    Dim ordinalPayID As Integer = dt.Columns("TransactionPaymentID").Ordinal
                    ' Marks an inactive payment type as active in memory when any transaction in
                    ' this shift used it. This must run before the amount dictionary is built, so
                    ' that amount(...) below has an entry for every listed payment type that
                    ' appears in a transaction.
                    For Each voPayType As clsDbPayments.clsDrPayments In dtPayments.Rows
                        ' Only querying inactive payment types.
                        If voPayType.fldPaymentActive = False Then
                            Dim found As Boolean = False
                            For Each row In dt.Rows
                                If CInt(row.Item(ordinalPayID)) = voPayType.fldPaymentID Then
                                    found = True
                                    Exit For
                                End If
                            Next
                            If found Then
                                voPayType.fldPaymentActive = True
                            End If
                        End If
                    Next

                    ' Get payment ID for cash.
                    Dim intCashID As Integer = -1
                    ' If more than one payment type is described as CASH, the last one in table
                    ' order wins; intCashID stays -1 when there is none.
                    For Each voPaymentType As clsDbPayments.clsDrPayments In dtPayments.Rows
                        If voPaymentType.fldPaymentDescription.ToUpper = "CASH" Then
                            intCashID = voPaymentType.fldPaymentID
                        End If
                    Next
                    ' Store amount of footer table.
                    For Each paymentType As clsDbPayments.clsDrPayments In dtPayments.Rows
                        ' Create an entry for each active payment type.
                        If paymentType.fldPaymentActive AndAlso payNames.Contains(paymentType.fldPaymentDescription.ToUpper) Then
                            ' Seeds each total at zero so the += additions below can index the
                            ' dictionary.
                            amount.Add(paymentType.fldPaymentID, 0)
                        End If
                    Next
                    For Each drv As dsPosCashflow.BodyRow In ds.Body.Rows
                        ' Initialise payment types for the row to zero.
                        drv.PaymentTypeCASH = 0
                        drv.PaymentTypeEFTPOS = 0
                        drv.PaymentTypeCHEQUE = 0
                        drv.PaymentTypeAccount = 0
                        drv.CashOut = 0
                    Next
                    Dim totalCashOut As Decimal = 0 ' Cash paid out by Clerk
                    Dim totalExpectedEft As Decimal = 0
                    For Each drv As dsPosCashflow.BodyRow In ds.Body.Rows
                        ' Iterate through the payments associated with the given sale.
                        For Each trsRow As DataRow In (From row As DataRow In dt.Rows Where row("TransactionSaleID") = drv.fldSaleID)
                            For Each trsPaymentType As clsDbPayments.clsDrPayments In dtPayments.Rows
                                ' Only get information for the given transaction's payment type.
                                If trsPaymentType.fldPaymentID = CInt(trsRow("TransactionPaymentID")) Then
                                    ' Select row handler based on payment type name.
                                    Select Case trsPaymentType.fldPaymentDescription.ToUpper
                                        Case "CASH"
                                            ' Add amount to appropriate fields in row and footer.
                                            drv.PaymentTypeCASH = drv.PaymentTypeCASH + RoundMoneyToFiveCents(trsRow("TransactionAmount"))
                                            amount(trsRow("TransactionPaymentID")) += RoundMoneyToFiveCents(trsRow("TransactionAmount"))
                                        Case "EFTPOS"
                                            drv.PaymentTypeEFTPOS = drv.PaymentTypeEFTPOS + CDec(trsRow("TransactionAmount"))
                                            totalExpectedEft += CDec(trsRow("TransactionAmount"))
                                            amount(trsRow("TransactionPaymentID")) += CDec(trsRow("TransactionAmount"))
                                            ' TransactionAmount2 on an EFTPOS transaction counts
                                            ' as cash out. It is added to the cash-out totals and
                                            ' also to the expected EFTPOS figure, so a 50.00
                                            ' payment with 20.00 cash out adds 70.00 to
                                            ' EftExpected.
                                            If trsRow.IsNull("TransactionAmount2") = False Then
                                                totalCashOut += CDec(trsRow("TransactionAmount2"))
                                                drv.CashOut += CDec(trsRow("TransactionAmount2"))
                                                totalExpectedEft += CDec(trsRow("TransactionAmount2"))
                                            End If
                                        Case "CHEQUE", "CHECK"
                                            drv.PaymentTypeCHEQUE = drv.PaymentTypeCHEQUE + CDec(trsRow("TransactionAmount"))
                                            amount(trsRow("TransactionPaymentID")) += CDec(trsRow("TransactionAmount"))
                                        Case "ACCOUNT"
                                            drv.PaymentTypeAccount = drv.PaymentTypeAccount + CDec(trsRow("TransactionAmount"))
                                            amount(trsRow("TransactionPaymentID")) += CDec(trsRow("TransactionAmount"))
                                    End Select
                                End If
                            Next
                        Next
                    Next

                    ' Footer section.
                    ' Get cash drops.
                    Dim rowFtr As dsPosCashflow.FooterRow = ds.Footer.NewFooterRow()

                    ' Starts at zero and sums every safe drop recorded for the shift.
                    Dim amountCashDrop As Decimal

                    ' Unlike the other lookups, this query does not take the open connection cn.
                    Using dtSafeDrop As clsDbPosSafeDrop.clsDtPosSafeDrop = clsDbPosSafeDrop.GetDataTable(clsDbPosSafeDrop.ParamSafeDropShiftID(intShiftID))
                        For Each drSafeDrop As clsDbPosSafeDrop.clsDrPosSafeDrop In dtSafeDrop.Rows
                            amountCashDrop += drSafeDrop.SafeDropAmount
                        Next
                    End Using

                    ' Footer totals are set only for active payment types, so a total column stays
                    ' unset when no active type has that description.
                    For Each paymentType As clsDbPayments.clsDrPayments In dtPayments.Rows
                        ' Only get information for the given transaction's payment type.
                        If paymentType.fldPaymentActive = True Then
                            ' Select row handler based on payment type name.
                            Select Case paymentType.fldPaymentDescription.ToUpper
                                Case "CASH"
                                    rowFtr.PaymentTypeCASHTotal = amount(paymentType.fldPaymentID)
                                Case "EFTPOS"
                                    rowFtr.PaymentTypeEFTPOSTotal = amount(paymentType.fldPaymentID)
                                    ' CashOutTotal is written inside the EFTPOS case, so it is
                                    ' only set when an active EFTPOS payment type exists.
                                    rowFtr.CashOutTotal = totalCashOut
                                Case "CHEQUE", "CHECK"
                                    rowFtr.PaymentTypeCHEQUETotal = amount(paymentType.fldPaymentID)
                                Case "ACCOUNT"
                                    rowFtr.PaymentTypeAccountTotal = amount(paymentType.fldPaymentID)
                            End Select
                        End If
                    Next

                    rowFtr.EftExpected = totalExpectedEft
                    rowFtr.SafeDrops = amountCashDrop

                    If intCashID >= 0 Then
                        ' The expected till equals cash taken minus safe drops minus EFTPOS cash
                        ' out. For example, 250.00 cash with 100.00 dropped and 40.00 cash out
                        ' gives 110.00.
                        rowFtr.TillCountExpected = amount(intCashID) - amountCashDrop - totalCashOut
                    Else
                        ' With no cash payment type, the expected till count is only the negative
                        ' of drops and cash out, for example -140.00 in the case above.
                        rowFtr.TillCountExpected = -amountCashDrop - totalCashOut
                    End If

                    ' The Footer table always receives exactly one row for the shift.
                    ds.Footer.Rows.Add(rowFtr)
                End Using
            End Using
        End Using

        ' Writes each column name and type of both tables to the console as diagnostic output;
        ' this does not change the returned dataset.
        Console.WriteLine("Body:")
        For Each drCol As DataColumn In ds.Tables("Body").Columns
            Console.WriteLine(drCol.ColumnName & ", " & drCol.DataType.Name)
        Next
        Console.WriteLine("Footer:")
        For Each drCol As DataColumn In ds.Tables("Footer").Columns
            Console.WriteLine(drCol.ColumnName & ", " & drCol.DataType.Name)
        Next
        Return ds

    End Function

End Class
