' Handles restaurant tables, server sync requests and several menu commands for the sales screen,
' with the current sale held in m_smSaleManager. A sale is resumed by LoadSale or
' LoadSaleFromSaleRecord, which claim it for this terminal, shift and operator, recalculate and
' save it, and then select its table. Table clicks unload the current sale, look up which tables
' have open sales, and load the clicked table's sale only if PosSync grants the load.
' PopulateTables builds the table list once, and the table timer refreshes only each table's
' HasSale flag. Recalculation always runs price breaks, row totals, sale total, then
' SaveSale(True).
Imports Valtatia.Logging

Partial Public Class frmSaleSalesScreen

    Inherits GalneVan.SaleFormBase

    Private Sub LoadSale(lngSaleID As Long)
        ' Resets the timeout first so a slow database load is not counted as operator inactivity.
        tmTimeout.ResetTimer()
        Log.LogInfo("Loading SaleID " & lngSaleID)

        ' The connection is opened only for the load and is disposed before any sale processing
        ' starts.
        Using sqlcSale As New SqlClient.SqlConnection(g_strConnectionString)
            sqlcSale.Open()

            m_smSaleManager.Sale = DbPcsSale.LoadByID(lngSaleID, sqlcSale, Nothing)

            sqlcSale.Close()
        End Using

        ' If LoadByID finds no sale, nothing else happens: no error is shown and the form is not
        ' refreshed.
        If m_smSaleManager.Sale IsNot Nothing Then
            ' Claims the sale for this terminal: it is taken off hold and stamped with the current
            ' shift, terminal name and operator before it is saved.
            m_smSaleManager.Sale.fldSaledHold = False
            m_smSaleManager.Sale.fldSalesShiftID = g_lngShiftID
            m_smSaleManager.Sale.fldSaleComputerName = Settings.TerminalName
            m_smSaleManager.Sale.fldOperatorCode = g_intOperatorCode

            ' Clear InTender if the current terminal holds InTender.
            If (m_smSaleManager.Sale.fldSaleInTender IsNot Nothing) AndAlso (m_smSaleManager.Sale.fldSaleInTender.Equals(Settings.TerminalName, StringComparison.OrdinalIgnoreCase)) Then
                ' The tender lock is released only when this terminal owns it, compared
                ' case-insensitively. For example, "TILL1" held and TerminalName "till1" clears
                ' it, but a lock held by "TILL2" is left in place.
                m_smSaleManager.Sale.fldSaleInTender = Nothing
                m_smSaleManager.Sale.SaleInTenderTimestampUtc = Nothing
            End If

            ' Recalculates before saving, in the order used throughout this file, so the saved
            ' totals match the lines just loaded.
            m_smSaleManager.PopulateSale()
            m_smSaleManager.UpdatePriceBreaks()
            m_smSaleManager.UpdateSaleRowTotals()
            m_smSaleManager.UpdateSaleTotal()
            m_smSaleManager.SaveSale(True)

            ClearInputs()
            UpdateFormState()
            UpdateSafeDropStatus()
            ' EberUser is cleared on every resume, so a value from a previous sale never carries
            ' over.
            m_smSaleManager.EberUser = Nothing

            ApplicationMessager.OnSaleResume(m_smSaleManager.Sale.fldSaleID)

            If Config.EnableRestarauntMode Then
                ' Clears the selection first so that a sale with no table, or a TableID matching
                ' no listed table, leaves nothing selected.
                rtiTables.SelectedTable = Nothing

                If (m_smSaleManager.Sale.TableID IsNot Nothing) Then
                    For Each rtTable As RestaurantTable In rtiTables.Tables
                        If (rtTable.ID = m_smSaleManager.Sale.TableID) Then
                            rtiTables.SelectedTable = rtTable
                            Exit For
                        End If
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Does the same work as LoadSale, but takes a sale record the caller already has instead of
    ''' reading it by ID. Any later change to one of the two methods needs the same change in the
    ''' other.
    ''' </summary>
    Private Sub LoadSaleFromSaleRecord(sSale As DbPcsSale)

        tmTimeout.ResetTimer()
        Log.LogInfo("Loading SaleID " & sSale.fldSaleID)

        ' Passing Nothing sets the manager's sale to Nothing and skips all of the processing
        ' below.
        m_smSaleManager.Sale = sSale

        If m_smSaleManager.Sale IsNot Nothing Then
            m_smSaleManager.Sale.fldSaledHold = False
            m_smSaleManager.Sale.fldSalesShiftID = g_lngShiftID
            m_smSaleManager.Sale.fldSaleComputerName = Settings.TerminalName
            m_smSaleManager.Sale.fldOperatorCode = g_intOperatorCode

            ' Clear InTender if the current terminal holds InTender.
            If (m_smSaleManager.Sale.fldSaleInTender IsNot Nothing) AndAlso (m_smSaleManager.Sale.fldSaleInTender.Equals(Settings.TerminalName, StringComparison.OrdinalIgnoreCase)) Then
                m_smSaleManager.Sale.fldSaleInTender = Nothing
                m_smSaleManager.Sale.SaleInTenderTimestampUtc = Nothing
            End If

            m_smSaleManager.PopulateSale()
            m_smSaleManager.UpdatePriceBreaks()
            m_smSaleManager.UpdateSaleRowTotals()
            m_smSaleManager.UpdateSaleTotal()
            m_smSaleManager.SaveSale(True)

            ClearInputs()
            UpdateFormState()
            UpdateSafeDropStatus()
            m_smSaleManager.EberUser = Nothing

            ApplicationMessager.OnSaleResume(m_smSaleManager.Sale.fldSaleID)

            If Config.EnableRestarauntMode Then
                rtiTables.SelectedTable = Nothing

                If (m_smSaleManager.Sale.TableID IsNot Nothing) Then
                    For Each rtTable As RestaurantTable In rtiTables.Tables
                        If (rtTable.ID = m_smSaleManager.Sale.TableID) Then
                            rtiTables.SelectedTable = rtTable
                            Exit For
                        End If
                    Next
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Handles a server request to log out the operator: it unloads the sale and then either
    ''' switches to hot cashier or goes back to the login form.
    ''' </summary>
    Private Sub m_psSync_ServerRequestLogOutOperator(sender As Object, e As EventArgs) Handles m_psSync.ServerRequestLogOutOperator
        ' Unlike the unload request below, this passes False to UnloadSale.
        UnloadSale(False)

        If Config.SaleCompleteForceHotCashier Then
            ActionHotCashier()
        Else
            ApplicationMessager.OnSaleIdle()
            ' Stops the timeout before logging the operator out, so it cannot fire while the login
            ' form is being shown.
            tmTimeout.Enabled = False

            PosSync.OnLogOffOperator()
            BusinessLogic.OperatorLogout()

            g_objDisplayManager.ShowPrimaryForm(New frmSaleLogin)
        End If
    End Sub

    ''' <summary>
    ''' Handles a server request to unload the sale: it passes True to UnloadSale and goes to hot
    ''' cashier only when the config asks for it.
    ''' </summary>
    Private Sub m_psSync_ServerRequestUnloadSale(sender As Object, e As EventArgs) Handles m_psSync.ServerRequestUnloadSale
        UnloadSale(True)

        If Config.SaleCompleteForceHotCashier Then
            ActionHotCashier()
        End If
    End Sub

    ''' <summary>
    ''' Only a sale that is assigned to a table is saved and set aside; a sale with no table stays
    ''' current and MakeSureSaleExists then keeps it.
    ''' </summary>
    Private Sub rtiTables_NewSaleClicked(sender As Object, e As EventArgs) Handles rtiTables.NewSaleClicked
        If (m_smSaleManager.Sale IsNot Nothing) AndAlso (m_smSaleManager.Sale.TableID IsNot Nothing) Then
            m_smSaleManager.UpdatePriceBreaks()
            m_smSaleManager.UpdateSaleRowTotals()
            m_smSaleManager.UpdateSaleTotal()
            m_smSaleManager.SaveSale(True)

            UnloadSale(True)
            ApplicationMessager.OnSaleIdle()

            ' Resets the customer, postcode and display rows as well as the sale, so the next sale
            ' starts with the default customer.
            m_smSaleManager.Sale = Nothing
            m_smSaleManager.CurrentSaleCustomer = m_smSaleManager.DefaultSaleCustomer

            m_smSaleManager.Postcode = String.Empty
            SaleDisplayClearRows()
            ClearInputs()
            UpdateSafeDropStatus()
            m_smSaleManager.UpdateSaleTotal()
        End If

        ' Runs on both paths, so after this handler there is always a current sale.
        MakeSureSaleExists()
        UpdateFormState()
    End Sub

    Private Sub rtiTables_SetTableClicked(sender As Object, e As EventArgs) Handles rtiTables.SetTableClicked
        ' The timeout stays disabled while the table picker dialog is open, and is enabled again
        ' when the handle is disposed.
        Using tmTimeout.AcquireDisableHandle
            Using frmPopup As New frmPopupSelectTable
                If frmPopup.ShowDialog(g_objDisplayManager.PrimaryForm) = DialogResult.OK Then
                    ' Makes sure a sale exists before TableID is read or set below.
                    MakeSureSaleExists()

                    If m_smSaleManager.Sale.TableID IsNot Nothing Then
                        For Each rtTable As RestaurantTable In rtiTables.Tables
                            If (rtTable.ID = m_smSaleManager.Sale.TableID) Then
                                ' Clears the HasSale flag on the old table before the sale moves,
                                ' so two tables never show the same sale.
                                rtTable.HasSale = False
                                rtiTables.SelectedTable = Nothing

                                Exit For
                            End If
                        Next
                    End If

                    ' If the picker returns Nothing, the sale is taken off its table and no table
                    ' is selected.
                    m_smSaleManager.Sale.TableID = frmPopup.PosTableID

                    If m_smSaleManager.Sale.TableID IsNot Nothing Then
                        For Each rtTable As RestaurantTable In rtiTables.Tables
                            If (rtTable.ID = m_smSaleManager.Sale.TableID) Then
                                rtTable.HasSale = True
                                rtiTables.SelectedTable = rtTable

                                Exit For
                            End If
                        Next
                    End If

                    ' Saves at once so that other terminals and the table timer see the new table
                    ' assignment.
                    m_smSaleManager.UpdatePriceBreaks()
                    m_smSaleManager.UpdateSaleRowTotals()
                    m_smSaleManager.UpdateSaleTotal()
                    m_smSaleManager.SaveSale(True)
                    UpdateFormState()
                End If
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Loads the sale that belongs to the clicked table, if there is one, after saving the current
    ''' sale away.
    ''' </summary>
    Private Sub rtiTables_TableClicked(sender As Object, e As RestaurantTableSwitcher.RestarauntTableEventArgs) Handles rtiTables.TableClicked
        If m_smSaleManager.Sale IsNot Nothing Then
            ' The current sale is unloaded even if the clicked table has no sale, in which case
            ' the screen is left with no sale.
            UnloadSale(True)
        End If

        Dim dicSaleIDs As Dictionary(Of Guid, Long)

        Using sqlcSaleCheck As New SqlClient.SqlConnection(g_strConnectionString)
            sqlcSaleCheck.Open()
            ' Maps each table ID to the ID of its open sale. A table missing from this map has no
            ' sale.
            dicSaleIDs = DbPcsSale.GetSaleIDsForTables(sqlcSaleCheck)
            sqlcSaleCheck.Close()
        End Using

        If dicSaleIDs.ContainsKey(e.Table.ID) Then
            ' PosSync must grant the load first. A refusal means another terminal is tendering the
            ' sale, so the selection is cleared and the operator is told.
            If PosSync.RequestSaleLoad(dicSaleIDs(e.Table.ID)) Then
                LoadSale(dicSaleIDs(e.Table.ID))
            Else
                rtiTables.SelectedTable = Nothing
                MsgBox("Another terminal is tendering this sale. Unable to load table.", MsgBoxStyle.Exclamation, "Switch Tables")
            End If
        End If

        UpdateFormState()
    End Sub

    ''' <summary>
    ''' Any exception from the periodic refresh is swallowed, and the table flags stay as they were
    ''' until the next tick.
    ''' </summary>
    Private Sub timTableTimer_Tick(sender As Object, e As EventArgs) Handles timTableTimer.Tick
        Try
            UpdateTableStates()
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the whole table list from the active tables, in the order the database returns
    ''' them, and marks each table that has an open sale.
    ''' </summary>
    Private Sub PopulateTables()
        Dim rtEntry As RestaurantTable

        rtiTables.SelectedTable = Nothing

        Using sqlcConnection As New SqlClient.SqlConnection(g_strConnectionString)
            sqlcConnection.Open()

            Dim dicSaleIDs As Dictionary(Of Guid, Long) = DbPcsSale.GetSaleIDsForTables(sqlcConnection)

            ' The list is cleared only after the sale map has loaded, so a failure at that step
            ' leaves the old list in place.
            rtiTables.Tables.Clear()

            For Each dbpTable As DbPcsPosTable In DbPcsPosTable.LoadAllActiveSorted(sqlcConnection, Nothing)
                rtEntry = New RestaurantTable(dbpTable)
                rtEntry.HasSale = dicSaleIDs.ContainsKey(rtEntry.ID)

                rtiTables.Tables.Add(rtEntry)
            Next

            sqlcConnection.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Refreshes only the HasSale flags of the tables already listed. Tables added or removed in
    ''' the database appear only after PopulateTables runs again.
    ''' </summary>
    Private Sub UpdateTableStates()
        Dim rtEntry As RestaurantTable

        Using sqlcConnection As New SqlClient.SqlConnection(g_strConnectionString)
            sqlcConnection.Open()

            Dim dicSaleIDs As Dictionary(Of Guid, Long) = DbPcsSale.GetSaleIDsForTables(sqlcConnection)

            For Each rtEntry In rtiTables.Tables
                rtEntry.HasSale = dicSaleIDs.ContainsKey(rtEntry.ID)
            Next

            sqlcConnection.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Debug view of the sale record and its sale lines table. It does nothing when there is no
    ''' current sale.
    ''' </summary>
    Private Sub mnuDebugShowSaleInternals_Click(sender As Object, e As EventArgs) Handles mnuDebugShowSaleInternals.Click
        If m_smSaleManager.Sale IsNot Nothing Then
            Using frmDebugSaleInternals As New frmDebugSaleInternals
                frmDebugSaleInternals.SaleDataRow = m_smSaleManager.Sale
                frmDebugSaleInternals.SaleDataTable = m_smSaleManager.DsSale.dtSaleLines

                frmDebugSaleInternals.ShowDialog(g_objDisplayManager.PrimaryForm)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Debug command that runs the usual recalculation and save on the current sale.
    ''' </summary>
    Private Sub mnuDebugRecalcSale_Click(sender As Object, e As EventArgs) Handles mnuDebugRecalcSale.Click
        m_smSaleManager.UpdatePriceBreaks()
        m_smSaleManager.UpdateSaleRowTotals()
        m_smSaleManager.UpdateSaleTotal()
        m_smSaleManager.SaveSale(True)
    End Sub

    ''' <summary>
    ''' Shows the stored fldSaleGrandTotalEx next to the totals of a Sale object freshly loaded by
    ''' ID. Any exception, including the one raised when there is no current sale, is shown in a
    ''' message box.
    ''' </summary>
    Private Sub mnuDebugCompareTotals_Click(sender As Object, e As EventArgs) Handles mnuDebugCompareTotals.Click
        Try
            Dim scSale As Sale = Sale.Load(m_smSaleManager.Sale.fldSaleID)
            MsgBox("Original: " & m_smSaleManager.Sale.fldSaleGrandTotalEx & vbCrLf & "Total: " & scSale.TotalIncTax & vbCrLf & "Grand Total: " & scSale.GrandTotalIncTax)
        Catch ex As Exception
            MsgBox(ex.GetType.Name & ": " & ex.Message, MsgBoxStyle.Critical, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Throws a test exception and passes it to HandleError, so the recoverable error path can be
    ''' tried.
    ''' </summary>
    Private Sub mnuDebugCrashRecoverable_Click(sender As Object, e As EventArgs) Handles mnuDebugCrashRecoverable.Click
        UsesScanner = False

        Try
            Throw New ApplicationException("Test crash")
        Catch ex As Exception
            HandleError(ex)
        Finally
            ' Runs in Finally so the scanner comes back on whatever HandleError does.
            UsesScanner = True
        End Try
    End Sub

    Private Sub mnuReceiptPrintQuote_Click(sender As Object, e As EventArgs) Handles mnuReceiptPrintQuote.Click
        Try
            ' A quote needs a current sale, its dataset and at least one sale line, and all three
            ' are checked before printing.
            If (m_smSaleManager.Sale IsNot Nothing) AndAlso (m_smSaleManager.DsSale IsNot Nothing) AndAlso (m_smSaleManager.DsSale.dtSaleLines.Count > 0) Then
                BusinessLogic.PrintQuote(m_smSaleManager.Sale.fldSaleID, Me)
            Else
                MessageBox.Show(Me, "Quote receipts can only br printed if there is an active sale with sale lines.", "Print Quote", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the Shopify order pick popup as a modal dialog owned by this form.
    ''' </summary>
    Private Sub mnuMenuShopifyOrderPick_Click(sender As Object, e As EventArgs) Handles mnuMenuShopifyOrderPick.Click
        Using frmPopup As New frmPopupShopifyPick
            frmPopup.ShowDialog(Me)
        End Using
    End Sub

    Private Sub mnuMenuCashAdjustment_Click(sender As Object, e As EventArgs) Handles mnuMenuCashAdjustment.Click
        ' The menu item does nothing unless cash flow is enabled in the settings.
        If Settings.EnableCashFlow Then
            Try
                ' The scanner is turned off while dialogs are open. Each Exit Sub below still runs
                ' Finally, which turns the scanner back on.
                UsesScanner = False

                ' The operator code is read before the permission prompt runs, and that value is
                ' stored as OperatorCodeAuth.
                Dim intOperatorID As Short = g_intOperatorCode

                If Not PermissionSet.GetPermission(g_objDisplayManager.PrimaryForm, PermissionEnum.AllowCashAdjustment, g_psOperatorPermissions) Then Exit Sub

                Dim decCashAmount As Decimal

                Using frmPopup As New frmPopupCashAdjustment
                    If frmPopup.ShowDialog(g_objDisplayManager.PrimaryForm) = DialogResult.OK Then
                        decCashAmount = frmPopup.Value
                    Else
                        ' Cancelling the amount dialog exits without saving anything.
                        Exit Sub
                    End If
                End Using

                Dim posCashAdjustment As New DbPcsPosCashAdjustment

                With posCashAdjustment
                    .SalesShiftID = g_lngShiftID
                    .OperatorCode = g_intOperatorCode
                    .OperatorCodeAuth = intOperatorID
                    ' Uses local time, not UTC.
                    .PosCashAdjustmentTimestamp = DateTime.Now
                    .PosCashAdjustmentAmount = decCashAmount
                End With

                Using sqlcSave As New SqlClient.SqlConnection(g_strConnectionString)
                    sqlcSave.Open()
                    posCashAdjustment.Save(sqlcSave, Nothing)
                    sqlcSave.Close()
                End Using
            Catch ex As Exception
                HandleError(ex)
            Finally
                UsesScanner = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Starts a new sale made of refund lines copied from a sale the operator picks. This is
    ''' allowed only when no sale is open.
    ''' </summary>
    Private Sub mnuMenuRefundSale_Click(sender As Object, e As EventArgs) Handles mnuMenuRefundSale.Click
        Try
            UsesScanner = False

            If Not PermissionSet.GetPermission(g_objDisplayManager.PrimaryForm, PermissionEnum.AllowRefundSale, g_psOperatorPermissions) Then Exit Sub

            If m_smSaleManager.Sale Is Nothing Then
                Dim lngSaleID As Long

                Using frmPopup As New frmPopupSelectSale
                    If frmPopup.ShowDialog(g_objDisplayManager.PrimaryForm) = DialogResult.OK Then
                        lngSaleID = frmPopup.SaleID
                    Else
                        Exit Sub
                    End If
                End Using

                ' Creates the new sale that will hold the refund lines before the original sale is
                ' loaded.
                MakeSureSaleExists()

                Dim scSale As Sale

                Using sqlcLoadSale As New SqlClient.SqlConnection(g_strConnectionString)
                    sqlcLoadSale.Open()
                    scSale = Sale.Load(lngSaleID, sqlcLoadSale, Nothing)
                    sqlcLoadSale.Close()
                End Using

                ' Copies the original sale's discount reason and type, so the refund lines are
                ' priced on the same discount basis.
                m_smSaleManager.Sale.fldDiscountResonID = scSale.DiscountReasonID
                m_smSaleManager.Sale.fldDiscountTypeID = scSale.DiscountTypeID

                m_smSaleManager.AddRefundLines(scSale.SaleLines, Nothing)

                ClearInputs()

                m_smSaleManager.UpdatePriceBreaks()
                m_smSaleManager.UpdateSaleRowTotals()
                m_smSaleManager.UpdateSaleTotal()
                m_smSaleManager.SaveSale(True)

                UpdateFormState()
                ' Runs after the save, so a timeout caused by this check cannot lose the refund
                ' lines.
                CheckOperatorInstantTimeout()
            Else
                MessageBox.Show(g_objDisplayManager.PrimaryForm, "Cannot refund a sale while a sale already exists." & vbCrLf & vbCrLf & "Cancel or complete the current sale before trying again.", "Refund Sale", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            HandleError(ex)
        Finally
            UsesScanner = True
        End Try
    End Sub

    Private Sub mnuDebugLoadSaleID_Click(sender As Object, e As EventArgs) Handles mnuDebugLoadSaleID.Click
        ' Non-numeric input, including a cancelled prompt, fails TryParse and is ignored. This
        ' path skips PosSync and loads the sale directly.
        Dim strInput As String = InputBox("Enter SaleID", "Load Sale", "", -1, -1)
        Dim lngSaleID As Long

        If (Long.TryParse(strInput, lngSaleID)) Then
            LoadSale(lngSaleID)
        End If
    End Sub
End Class
