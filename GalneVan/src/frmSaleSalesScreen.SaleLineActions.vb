' Implements the sales screen's till and line actions: cancelling a sale, safe drops, opening the
' drawer, clearing entry, deleting, re-quantifying, adding to, refunding and repricing the
' selected line, invoices, labels or dockets, loyalty cards and product options. Most actions run
' inside a performance trace, many also hold a handle that disables the inactivity timeout while
' dialogs are open, and most turn UsesScanner off and restore it in Finally. The target line
' always comes from sdoSaleLines.SelectedRootRow. Each action that edits a line then calls
' m_smSaleManager's UpdatePriceBreaks, UpdateSaleRowTotals, UpdateSaleTotal and SaveSale(True) in
' that order before UpdateFormState. Errors go to HandleError, usually after being recorded on the
' trace.
Imports Valtatia.ExLabel.Sdk
Imports GalneVan.dsSaleEntry
Imports Valtatia.POS.ReceiptEntities
Imports Valtatia.POS.ReceiptRendering
Imports Valtatia.Barcoding
Imports Valtatia.Logging
Imports System.Data.SqlClient

Partial Public Class frmSaleSalesScreen
    Inherits SaleFormBase

#Region "frmSaleSalesScreen Private Variables"

#End Region

#Region "SalesForm - Actions"

#Region "SalesForm - Actions - Cancel Sale"

    ''' <summary>
    ''' Occurs when the cancel sale button is clicked, or the supervisor is locking the POS in the middle of a sale
    ''' </summary>
    Private Sub ActionCancelSale()
        ' The trace is created first and the timeout-disable handle second, so they are disposed
        ' in reverse order; an Exit Sub inside Try still runs Finally and disposes both, which is
        ' how the early returns below leave scanner use restored and the timeout active again.
        Using tmr As New modPerformance.TraceObject()
            Using DisableRef = tmTimeout.AcquireDisableHandle()
                Try
                    ' Scanner use is off while the prompt is up and is turned back on in Finally
                    ' on every path, including the early returns after a No answer.
                    UsesScanner = False

                    ' confirm cancel
                    If modGlobals.Config.EnableSaleLogging Then
                        ' With sale logging on, the prompt also warns that the cancellation is
                        ' recorded; in both branches any answer other than Yes returns before the
                        ' sale manager is touched.
                        If MessageBox.Show(g_objDisplayManager.PrimaryForm, "Are you sure you want to cancel this sale?" & vbCrLf & vbCrLf & "This action will be recorded.", "Cancel Sale", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.Yes Then
                            Exit Sub
                        End If
                    Else
                        If MessageBox.Show(g_objDisplayManager.PrimaryForm, "Are you sure you want to cancel this sale?", "Cancel Sale", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.Yes Then
                            Exit Sub
                        End If
                    End If

                    ' cancel the sale
                    m_smSaleManager.CancelSale()

                    ' unload the sale
                    UnloadSale(True)

                    ' CancelSale runs before UnloadSale(True), so the manager cancels the sale it
                    ' still holds; the configuration can then force the hot-cashier action, and
                    ' table states are refreshed last whether or not that action ran.
                    If Config.SaleCompleteForceHotCashier Then
                        ActionHotCashier()
                    End If

                    ' update table states
                    UpdateTableStates()

                Catch ex As Exception
                    ' The exception is recorded on the trace before HandleError reports it; if a
                    ' later step such as UnloadSale failed, the sale may already have been
                    ' cancelled.
                    tmr.Exception(ex)
                    HandleError(ex)
                Finally
                    UsesScanner = True
                End Try
            End Using
        End Using
    End Sub

#End Region

#Region "SalesForm - Actions - Safe Drop"

    ''' <summary>
    ''' Perform safe drop.
    ''' </summary>
    Private Sub ActionSafeDrop()
        Using tmr As New modPerformance.TraceObject()
            Using DisableRef = tmTimeout.AcquireDisableHandle()
                Try
                    UsesScanner = False

                    ' check permissions
                    If Not PermissionSet.GetPermission(g_objDisplayManager.PrimaryForm, PermissionEnum.AllowSafeDrop, g_psOperatorPermissions) Then
                        ' Without the AllowSafeDrop permission the method returns before the
                        ' drawer is kicked or the popup is created.
                        Exit Sub
                    End If

                    ' The popup is pre-filled with the configured safe drop threshold, and the
                    ' drawer is kicked before the popup is shown.
                    Using popup As New frmPopupSafeDrop
                        ' set default amount
                        popup.Value = Settings.SafeDropThreshold

                        ' open cash drawer
                        Dim bKickDrawerResult As Boolean = PosHardware.KickCashDrawer
                        ' KickCashDrawer returns False on failure; the operator may retry any
                        ' number of times, and answering No leaves the loop with the kick
                        ' unsuccessful, yet the popup is still shown, so a drop can still be
                        ' entered.
                        While bKickDrawerResult = False
                            If MsgBox("Cash drawer failed to open. Try again?", MsgBoxStyle.YesNo, "Cash Drawer") <> MsgBoxResult.Yes Then
                                Exit While
                            Else
                                bKickDrawerResult = PosHardware.KickCashDrawer
                            End If
                        End While

                        ' open safe drop popup
                        If popup.ShowDialog(g_objDisplayManager.PrimaryForm) = System.Windows.Forms.DialogResult.OK Then

                            ' log safe drop
                            BusinessLogic.SafeDrop(g_lngShiftID, popup.Value, Me)

                            ' raise application event
                            ApplicationMessager.OnSafeDrop(g_lngShiftID, popup.Value)

                            ' The drop is logged for the current shift and the event raised with
                            ' the same shift and amount before the status refresh runs; cancelling
                            ' the popup skips all three steps.
                            UpdateSafeDropStatus()
                        End If
                    End Using

                Catch ex As Exception
                    tmr.Exception(ex)
                    HandleError(ex)
                Finally
                    UsesScanner = True
                End Try
            End Using
        End Using
    End Sub

#End Region

#Region "SalesForm - Actions - Cancel Entry"

    ''' <summary>
    ''' Cancel any entry that has been typed
    ''' </summary>
    Private Sub ActionCancelEntry()
        ' No dialog is opened here, so the timeout is only reset rather than disabled; scanner use
        ' is off while ClearInputs runs and restored in Finally.
        Using tmr As New modPerformance.TraceObject()
            Try
                ' update timeout
                tmTimeout.ResetTimer()
                UsesScanner = False

                ' clear sale inputs and update form
                ClearInputs()

            Catch ex As Exception
                tmr.Exception(ex)
                HandleError(ex)
            Finally
                UsesScanner = True
            End Try
        End Using
    End Sub

#End Region

#Region "SalesForm - Actions - Delete Row"

    ''' <summary>
    ''' Remove the item selected in <see cref="sdoSaleLines"/> from the sale
    ''' </summary>
    Private Sub ActionDeleteRow()

        ' Like cancel entry, this resets rather than disables the timeout, even though a
        ' confirmation box may be shown when sale logging is enabled.
        Using tmr As New modPerformance.TraceObject
            Try
                ' update timeout
                tmTimeout.ResetTimer()
                UsesScanner = False

                ' get the selected line
                Dim dr As dtSaleLinesRow = sdoSaleLines.SelectedRootRow

                ' ensure it isn't null
                If dr IsNot Nothing Then

                    ' confirm delete
                    If modGlobals.Config.EnableSaleLogging Then
                        ' The confirmation appears only when sale logging is enabled; otherwise
                        ' the line is deleted at once. Answering No returns through Exit Sub,
                        ' which also skips the recalculation and save at the end.
                        If MessageBox.Show(g_objDisplayManager.PrimaryForm, "Are you sure you want to delete this line?" & vbCrLf & vbCrLf & "This action will be recorded.", "Delete Line", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.Yes Then
                            Exit Sub
                        End If
                    End If

                    ' if the line is the invoice account number, reset it
                    If dr.Barcode = Config.DefaultSaleAccountProduct Then
                        ' Deleting a line whose barcode equals the configured default sale account
                        ' product also clears the sale's invoice number; this happens before the
                        ' row is deleted, while dr is still readable.
                        m_smSaleManager.Sale.fldSaleInvoiceNumber = String.Empty
                    End If

                    ' A line with no ParentIndex is top-level and is deleted with True. A child
                    ' line is deleted, with False, only when DeconstructKit returns True for the
                    ' selected row; if it returns False the row stays but the recalculation below
                    ' still runs.
                    If dr.IsParentIndexNull() Then
                        DeleteRow(dr, True)
                    ElseIf DeconstructKit(sdoSaleLines.SelectedRootRow) Then
                        DeleteRow(dr, False)
                    End If

                End If

                ' The recalculation and save run even when no line was selected: price breaks
                ' first, then row totals, then the sale total, then SaveSale(True) persists the
                ' result and the form is refreshed.
                m_smSaleManager.UpdatePriceBreaks()
                m_smSaleManager.UpdateSaleRowTotals()
                m_smSaleManager.UpdateSaleTotal()
                m_smSaleManager.SaveSale(True)
                UpdateFormState()
            Catch ex As Exception
                tmr.Exception(ex)
                HandleError(ex)
            Finally
                UsesScanner = True
            End Try
        End Using
    End Sub

#End Region

#Region "SalesForm - Actions - Change Quantity"

    ''' <summary>
    ''' Actions changing the quantity in <see cref="sdoSaleLines"/>'s selected row
    ''' </summary>
    Private Sub ActionChangeQuantity()
        Using tmr As New modPerformance.TraceObject
            Using DisableRef = tmTimeout.AcquireDisableHandle()
                Try
                    UsesScanner = False

                    Dim dr As dtSaleLinesRow = sdoSaleLines.SelectedRootRow
                    If dr IsNot Nothing Then
                        ' The prompt says weight or quantity from the line's WeightBased flag; IIf
                        ' returns Object, which the string concatenation turns back into text.
                        Using popup As New frmPopupWeightAmount("Enter new " & IIf(dr.WeightBased, "weight", "quantity") & ":")
                            ' On OK the entered value goes to ChangeSaleLineAmount, whereas
                            ' ActionAddAmount calls AddSaleLineAmount; cancelling leaves the line
                            ' untouched and skips the save.
                            If popup.ShowDialog(g_objDisplayManager.PrimaryForm) = System.Windows.Forms.DialogResult.OK Then
                                ' set amount
                                ChangeSaleLineAmount(dr, popup.Value)
                                m_smSaleManager.UpdatePriceBreaks()
                                m_smSaleManager.UpdateSaleRowTotals()
                                m_smSaleManager.UpdateSaleTotal()
                                m_smSaleManager.SaveSale(True)
                                UpdateFormState()
                            End If
                        End Using
                    End If

                Catch ex As Exception
                    tmr.Exception(ex)
                    HandleError(ex)
                Finally
                    UsesScanner = True
                End Try
            End Using
        End Using
    End Sub

#End Region

#Region "SalesForm - Actions - Add Amount"

    ''' <summary>
    ''' Adds an amount to the line selected in <see cref="sdoSaleLines"/> (intended for restaurant mode)
    ''' </summary>
    Private Sub ActionAddAmount()
        Using tmr As New modPerformance.TraceObject
            Using DisableRef = tmTimeout.AcquireDisableHandle()
                Try
                    UsesScanner = False

                    ' get selected sale line
                    Dim dr As dtSaleLinesRow = sdoSaleLines.SelectedRootRow
                    If dr IsNot Nothing Then
                        ' get corresponding product
                        Dim prdProduct As Product = If(Cache.ProductsByCode.ContainsKey(dr.ProductCode), Cache.ProductsByCode(dr.ProductCode), Nothing)
                        If prdProduct IsNot Nothing Then
                            Dim decAmount As Decimal
                            ' is product weight based?
                            If dr.WeightBased Then
                                ' ensure scale is ready
                                If Not PosHardware.ScaleReady Then
                                    ' A weight-based line needs a ready scale; otherwise the
                                    ' operator is told and the method returns with nothing
                                    ' changed.
                                    MessageBox.Show(g_objDisplayManager.PrimaryForm, "Cannot pick weight-based item. Scale is not ready.", "Scale Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    Exit Sub
                                End If

                                ' pick weight for product
                                Using popup As New frmPopupGetWeight(m_smSaleManager.Sale?.fldSaleID, prdProduct, Nothing, dr.PricePerUnitIncTax)
                                    ' The weight popup gets the current sale ID (Nothing when
                                    ' there is no sale, through the ?. operator), the product and
                                    ' the line's per-unit price including tax; its NetWeight
                                    ' becomes the amount, and cancelling returns without changing
                                    ' the line.
                                    If popup.ShowDialog(g_objDisplayManager.PrimaryForm) = Windows.Forms.DialogResult.OK Then
                                        decAmount = popup.NetWeight
                                    Else
                                        Exit Sub
                                    End If
                                End Using
                            Else
                                ' For count-based lines the amount passed is always 1, whatever
                                ' the line's current quantity.
                                decAmount = 1
                            End If

                            ' add amount to line
                            AddSaleLineAmount(dr, decAmount)
                            m_smSaleManager.UpdatePriceBreaks()
                            m_smSaleManager.UpdateSaleRowTotals()
                            m_smSaleManager.UpdateSaleTotal()
                            m_smSaleManager.SaveSale(True)
                            UpdateFormState()
                        End If
                    End If

                Catch ex As Exception
                    tmr.Exception(ex)
                    HandleError(ex)
                Finally
                    UsesScanner = True
                End Try
            End Using
        End Using
    End Sub

#End Region

#Region "SalesForm - Actions - Cash Drawer"

    ''' <summary>
    ''' Open the cash drawer
    ''' </summary>
    Private Sub ActionCashDrawer()
        ' The drawer is kicked only with the AllowCashDrawer permission; a refused permission ends
        ' the action with no further prompt.
        Using tmr As New modPerformance.TraceObject()
            Using DisableRef = tmTimeout.AcquireDisableHandle()
                Try
                    UsesScanner = False

                    ' check permissions
                    If PermissionSet.GetPermission(g_objDisplayManager.PrimaryForm, PermissionEnum.AllowCashDrawer, g_psOperatorPermissions) Then
                        Dim bKickCashDrawerResult = PosHardware.KickCashDrawer
                        ' KickCashDrawer is repeated while it returns False and the operator
                        ' answers Yes; any other answer gives up.
                        While bKickCashDrawerResult = False
                            If MessageBox.Show(g_objDisplayManager.PrimaryForm, "Cash drawer failed to open. Try again?", "Cash Drawer", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.Yes Then
                                Exit While
                            Else
                                bKickCashDrawerResult = PosHardware.KickCashDrawer
                            End If
                        End While
                    End If
                Catch ex As Exception
                    ' Errors here go to HandleError without being recorded on the trace object.
                    HandleError(ex)
                Finally
                    UsesScanner = True
                End Try
            End Using
        End Using
    End Sub

#End Region

#Region "SalesForm - Actions - Refund Line"

    ''' <summary>
    ''' Refund the selected item in <see cref="sdoSaleLines"/> if it's not already refunded
    ''' </summary>
    Private Sub ActionRefundLine()
        Using tmr As New modPerformance.TraceObject()
            Using DisableRef = tmTimeout.AcquireDisableHandle()
                Try
                    UsesScanner = False

                    ' get dr
                    Dim dr As dtSaleLinesRow = sdoSaleLines.SelectedRootRow
                    If dr IsNot Nothing Then

                        ' A line with a negative quantity counts as already refunded: permission
                        ' and reason steps are skipped and the sign flip below turns it back
                        ' positive, for example quantity -2 becomes 2. A line with zero or
                        ' positive quantity needs AllowRefunds.
                        If Not dr.Quantity < 0 Then ' do not prompt for refund reason if product is already refunded (ex disabling product)
                            ' check permissions
                            If Not PermissionSet.GetPermission(g_objDisplayManager.PrimaryForm, PermissionEnum.AllowRefunds, g_psOperatorPermissions) Then
                                ' Exit Try jumps straight to Finally, skipping the line update,
                                ' and the Using blocks then dispose as normal.
                                Exit Try
                            End If

                            ' ask reason for refund
                            If modGlobals.Config.RefundAskForReason Then
                                Dim spr As DbPcsSaleProductRefund
                                ' The existing refund record is looked up by sale ID and the
                                ' line's Index, which is also what a new record stores as
                                ' SaleProductID; each database step uses its own connection,
                                ' closed before any popup opens.
                                Using cnConnection As New SqlConnection(g_strConnectionString)
                                    cnConnection.Open()

                                    spr = DbPcsSaleProductRefund.LoadBySaleIDProductID(dr.SaleID, dr.Index, cnConnection, Nothing)

                                    cnConnection.Close()
                                End Using
                                ' With no saved record, a new one starts with an empty reason; it
                                ' is written only if the operator confirms the popup.
                                If spr Is Nothing Then
                                    ' create new entry
                                    spr = New DbPcsSaleProductRefund()
                                    spr.SaleID = dr.SaleID
                                    spr.SaleProductID = dr.Index
                                    spr.RefundReason = String.Empty
                                End If

                                ' get refund popup
                                Using popup As New frmPopupRefund
                                    ' The popup starts from any previously saved reason, and the
                                    ' edited reason is saved on a fresh connection before the line
                                    ' is updated.
                                    popup.Reason = spr.RefundReason

                                    ' open refund popup
                                    If popup.ShowDialog(g_objDisplayManager.PrimaryForm) = System.Windows.Forms.DialogResult.OK Then
                                        spr.RefundReason = popup.Reason
                                        Using cnConnection As New SqlConnection(g_strConnectionString)
                                            cnConnection.Open()
                                            spr.Save(cnConnection, Nothing)
                                            cnConnection.Close()
                                        End Using
                                    Else
                                        ' Cancelling the reason popup uses Exit Try, so the line
                                        ' is not refunded at all.
                                        Exit Try
                                    End If
                                End Using
                            End If
                        End If

                        ' The line is re-sent with quantity negated and, for weight-based lines or
                        ' when weight is allowed on quantity items, weight negated too, otherwise
                        ' zero; prices pass through unchanged. For example quantity 2 and weight
                        ' 0.5 on a weight-based line become -2 and -0.5. Null gift card and
                        ' printed fields are passed as Nothing through nullable casts.
                        m_smSaleManager.SaleDisplayUpdateLine(dr.Index, dr.ProductCode, dr.Barcode, dr.Description, dr.WeightBased, dr.Taxable, -dr.Quantity, IIf(dr.WeightBased Or Config.AllowWeightOnQuantityItems, -dr.Weight, 0D), dr.PricePerItem, dr.TaxPerItem, dr.OrigPricePerItem, dr.OrigTaxPerItem, dr.PricePerUnitIncTax, dr.ManualWeight, dr.ManualPrice, dr.IsWeightCalculated, If(dr.IsMetaGiftCardIDNull, CType(Nothing, Integer?), dr.MetaGiftCardID), If(dr.IsMetaGiftCardCodeNull, Nothing, dr.MetaGiftCardCode), dr.PriceBreakPricePerUnitIncTax, dr.PriceBreakTaxPerItem, If(dr.IsPrintedNull, CType(Nothing, Boolean?), dr.Printed), dr.IsPriceBreak)
                        m_smSaleManager.UpdatePriceBreaks()
                        m_smSaleManager.UpdateSaleRowTotals()
                        m_smSaleManager.UpdateSaleTotal()
                        m_smSaleManager.SaveSale(True)
                        UpdateFormState()
                    End If
                Catch ex As Exception
                    tmr.Exception(ex)
                    HandleError(ex)
                Finally
                    UsesScanner = True
                End Try
            End Using
        End Using
    End Sub

#End Region

#Region "SalesForm - Actions - Change Price"

    ''' <summary>
    ''' Opens markdown popup if the item selected in <see cref="sdoSaleLines"/> is not refunded
    ''' </summary>
    Private Sub ActionChangePrice()

        Using tmr As New modPerformance.TraceObject()
            Using DisableRef = tmTimeout.AcquireDisableHandle()
                Try
                    UsesScanner = False

                    ' get selected sale line
                    Dim dr As dtSaleLinesRow = sdoSaleLines.SelectedRootRow
                    ' Only lines with a positive quantity can be repriced; refunded or
                    ' zero-quantity lines are ignored without any message.
                    If dr IsNot Nothing AndAlso dr.Quantity > 0 Then
                        ' confirm permission
                        If Not PermissionSet.GetPermission(g_objDisplayManager.PrimaryForm, PermissionEnum.AllowMarkdowns, g_psOperatorPermissions) Then
                            Exit Sub
                        End If

                        ' decNewPrice holds the price before the change and is used only in the
                        ' log line; newPriceIncTax stays Nothing unless a popup is confirmed, and
                        ' that alone decides whether the line is changed.
                        Dim decNewPrice As Decimal
                        Dim newPriceIncTax As Decimal?
                        ' Advanced markdown logs GrandTotal as the old price, while the popup's
                        ' starting figure is built from the original ex-tax price per item rather
                        ' than the line's current price.
                        If modGlobals.Config.MarkdownAdvanced Then
                            decNewPrice = dr.GrandTotal
                            If modGlobals.Config.MarkdownMultiMode Then
                                ' Multi-mode hands the popup the original per-line price including
                                ' tax plus quantity, weight and weighing mode, and takes its
                                ' result directly as the new per-line price.
                                Dim oldPricing As New Pricing(dr.Quantity, dr.Weight, dr.WeightBased, dr.Taxable) With {
                                    .PricePerItemExTax = dr.OrigPricePerItem
                                }
                                Using popup As New frmPopupMarkdownMultiMode
                                    popup.OriginalPricePerLineIncTax = oldPricing.PricePerLineIncTax
                                    popup.Quantity = oldPricing.Quantity
                                    popup.Weight = oldPricing.Weight
                                    popup.WeightBased = oldPricing.WeightBased
                                    If popup.ShowDialog(g_objDisplayManager.PrimaryForm) = System.Windows.Forms.DialogResult.OK Then
                                        newPriceIncTax = popup.PricePerLineIncTax
                                    End If
                                End Using
                            Else
                                Dim oldPricing As New Pricing(dr.Quantity, dr.Weight, dr.WeightBased, dr.Taxable) With {
                                    .PricePerItemExTax = dr.OrigPricePerItem
                                }
                                Using popup As New frmPopupMarkdown
                                    ' Single-mode shows either the per-unit or the per-line
                                    ' original price according to MarkdownUseUnitPrice and writes
                                    ' the entry back into the same Pricing property, so a per-unit
                                    ' entry is converted by Pricing into the per-line figure read
                                    ' next.
                                    If modGlobals.Config.MarkdownUseUnitPrice Then
                                        popup.OriginalPrice = oldPricing.PricePerUnitIncTax
                                    Else
                                        popup.OriginalPrice = oldPricing.PricePerLineIncTax
                                    End If
                                    If popup.ShowDialog(g_objDisplayManager.PrimaryForm) = System.Windows.Forms.DialogResult.OK Then
                                        ' set new value
                                        If modGlobals.Config.MarkdownUseUnitPrice Then
                                            oldPricing.PricePerUnitIncTax = popup.NewPrice
                                        Else
                                            oldPricing.PricePerLineIncTax = popup.NewPrice
                                        End If
                                        newPriceIncTax = oldPricing.PricePerLineIncTax
                                    End If
                                End Using
                            End If
                        Else
                            ' The simple path starts from the current GrandTotal as the line price
                            ' and, through Pricing, shows it per unit or per line; the entry goes
                            ' back through the same property, so the new price is always read out
                            ' of Pricing per line.
                            Dim linePricing As New Pricing(dr.Quantity, dr.Weight, dr.WeightBased, dr.Taxable) With {
                                .PricePerLineIncTax = dr.GrandTotal
                            }
                            If modGlobals.Config.MarkdownUseUnitPrice Then
                                decNewPrice = linePricing.PricePerUnitIncTax
                            Else
                                decNewPrice = linePricing.PricePerLineIncTax
                            End If

                            ' get new value
                            Using popup As New frmPopupWeightAmount("Enter new price:", decNewPrice)
                                If popup.ShowDialog(g_objDisplayManager.PrimaryForm) = System.Windows.Forms.DialogResult.OK Then
                                    ' set new value
                                    If modGlobals.Config.MarkdownUseUnitPrice Then
                                        linePricing.PricePerUnitIncTax = popup.Value
                                    Else
                                        linePricing.PricePerLineIncTax = popup.Value
                                    End If
                                    newPriceIncTax = linePricing.PricePerLineIncTax
                                End If
                            End Using
                        End If

                        ' Only a confirmed popup reaches here; the change is logged with the line
                        ' index, product code, old and new price.
                        If newPriceIncTax IsNot Nothing Then
                            ' write to log
                            Log.LogInfo("Changing line price. Index=" & CStr(dr.Index) & " PLU=" & dr.ProductCode & " OldPrice=" & CStr(decNewPrice) & " NewPrice=" & CStr(newPriceIncTax))

                            ' update newpricing
                            Dim newPricing As New Pricing(dr.Quantity, dr.Weight, dr.WeightBased, dr.Taxable)
                            ' A fresh Pricing built from the line's quantity, weight and flags
                            ' turns the per-line price into the per-item ex-tax, tax and per-unit
                            ' figures passed to the display update.
                            newPricing.PricePerLineIncTax = newPriceIncTax.Value

                            ' mark line as overidden and refresh line display
                            dr.ManualPrice = True
                            ' ManualPrice is set on the row first so the same value goes to
                            ' SaleDisplayUpdateLine; the original price fields are kept, the
                            ' price-break price and tax take the new per-item figures, Printed is
                            ' passed as Nothing and IsPriceBreak as False.
                            m_smSaleManager.SaleDisplayUpdateLine(dr.Index, dr.ProductCode, dr.Barcode, dr.Description, dr.WeightBased, dr.Taxable, newPricing.Quantity, newPricing.Weight, newPricing.PricePerItemExTax, newPricing.TaxPerItem, dr.OrigPricePerItem, dr.OrigTaxPerItem, newPricing.PricePerUnitIncTax, dr.ManualWeight, dr.ManualPrice, dr.IsWeightCalculated, If(dr.IsMetaGiftCardIDNull, CType(Nothing, Integer?), dr.MetaGiftCardID), If(dr.IsMetaGiftCardCodeNull, Nothing, dr.MetaGiftCardCode), newPricing.PricePerItemIncTax, newPricing.TaxPerItem, Nothing, False)
                            m_smSaleManager.UpdatePriceBreaks()
                            m_smSaleManager.UpdateSaleRowTotals()
                            m_smSaleManager.UpdateSaleTotal()
                            m_smSaleManager.SaveSale(True)
                            UpdateFormState()
                        End If
                    End If
                Catch ex As Exception
                    tmr.Exception(ex)
                    HandleError(ex)
                Finally
                    UsesScanner = True
                End Try
            End Using
        End Using
    End Sub

#End Region

#Region "SalesForm - Action - Process Invoice"

    ''' <summary>
    ''' Shows the process-invoice popup while the timeout is disabled; there is no Try here, so
    ''' exceptions from the popup reach the caller.
    ''' </summary>
    Private Sub ActionProcessInvoice()
        Using tmr As New modPerformance.TraceObject()
            Using DisableRef = tmTimeout.AcquireDisableHandle()
                Using popup As New frmPopupProcessInvoice
                    popup.ShowDialog(g_objDisplayManager.PrimaryForm)
                End Using
            End Using
        End Using
    End Sub

#End Region

#Region "SalesForm - Action - Print Label"

    Private Sub ActionPrintLabel()
        Using DisableRef = tmTimeout.AcquireDisableHandle()
            Try
                ' Restaurant mode prints a product docket instead of a label; otherwise label
                ' printing must be enabled, a line selected and its product found in the cache, or
                ' nothing happens.
                If Config.EnableRestarauntMode Then
                    PrintProductDocket()
                Else
                    If Settings.LabelPrintingEnable Then
                        If sdoSaleLines.SelectedRootRow IsNot Nothing Then
                            Dim drSale As dtSaleLinesRow = sdoSaleLines.SelectedRootRow
                            Dim product As Product = Cache.GetProductByCode(drSale.ProductCode)
                            If product IsNot Nothing Then
                                ' The choice of popup follows the cached product's WeightBased
                                ' flag; the weight popup gets the line's weight as its net weight,
                                ' while the quantity popup gets only the product.
                                If product.WeightBased Then
                                    Using popup As New frmPopupPrintLabelWeight
                                        popup.Product = product
                                        popup.SetNetWeight(drSale.Weight)
                                        popup.ShowDialog(g_objDisplayManager.PrimaryForm)
                                    End Using
                                Else
                                    Using popup As New frmPopupPrintLabelQuantity
                                        popup.Product = product
                                        popup.ShowDialog(g_objDisplayManager.PrimaryForm)
                                    End Using
                                End If
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                HandleError(ex)
            End Try
        End Using
    End Sub

#End Region

#Region "SalesForm - Actions - Access Loyalty"

    ''' <summary>
    ''' Launch the loyalty popup for card entry
    ''' </summary>
    Private Sub ActionLoyalty()
        Using DisableRef = tmTimeout.AcquireDisableHandle()
            Try
                Using frm As New frmPopupValtatiaLoyalty()
                    frm.CurrentLoyaltyCard = m_smSaleManager.CurrentLoyaltyCard
                    ' The popup starts with the current card. Cancelling changes nothing; OK with
                    ' a card sets it, OK with no card clears it, and both then rerun the
                    ' recalculation chain and save.
                    If frm.ShowDialog(g_objDisplayManager.PrimaryForm) = System.Windows.Forms.DialogResult.OK Then
                        If frm.CurrentLoyaltyCard IsNot Nothing Then
                            ' MakeSureSaleExists runs before Sale.fldSaleID is read for the
                            ' loyalty event, which dereferences Sale.
                            MakeSureSaleExists()
                            m_smSaleManager.CurrentLoyaltyCard = frm.CurrentLoyaltyCard
                            ApplicationMessager.OnLoyaltyCardSelected(m_smSaleManager.Sale.fldSaleID, frm.CurrentLoyaltyCard, False)
                            m_smSaleManager.UpdatePriceBreaks()
                            m_smSaleManager.UpdateSaleRowTotals()
                            m_smSaleManager.UpdateSaleTotal()
                            m_smSaleManager.SaveSale(True)
                        Else
                            m_smSaleManager.CurrentLoyaltyCard = Nothing
                            m_smSaleManager.UpdatePriceBreaks()
                            m_smSaleManager.UpdateSaleRowTotals()
                            m_smSaleManager.UpdateSaleTotal()
                            m_smSaleManager.SaveSale(True)
                        End If
                    End If
                End Using
            Catch ex As Exception
                HandleError(ex)
            End Try
        End Using
    End Sub

#End Region

#End Region

#Region "Product Options"

    Private Sub ActionProductOptions()
        Try
            ' Scanner use is turned off inside Try before the timeout handle is taken, so Finally
            ' restores it even on the early Exit Sub.
            UsesScanner = False
            Using DisableRef = tmTimeout.AcquireDisableHandle()

                ' ensure an item is selected
                Dim dr As dtSaleLinesRow = sdoSaleLines.SelectedRootRow
                ' Nothing happens without a selection or when the product has no options;
                ' ProductOptionsByCode is indexed directly by the line's product code.
                If dr Is Nothing OrElse Cache.ProductOptionsByCode(dr.ProductCode).FirstOrDefault Is Nothing Then
                    Exit Sub
                End If

                ' get selected line and siblings
                Dim selectedParent As frmPopupProductOptions.Line
                Dim drChildList As New List(Of dtSaleLinesRow)
                Dim childLines As New List(Of frmPopupProductOptions.Line)
                ' Every sale row is scanned in ascending Index order and those whose ParentIndex
                ' equals the selected line's Index are collected, so the child lines reach the
                ' popup in that order.
                For Each drChild As dtSaleLinesRow In (From drRow In m_smSaleManager.DsSale.dtSaleLines.Rows
                                                       Select drLine = CType(drRow, dtSaleLinesRow)
                                                       Order By drLine.Index
                                                       Select drLine)
                    If Not drChild.IsParentIndexNull() AndAlso drChild.ParentIndex = dr.Index Then
                        ' info found
                        drChildList.Add(drChild)
                    End If
                Next
                ' The parent and its children are converted with Line.FromSaleRow and given to the
                ' popup as its starting state, with ApplyDefaults turned off.
                selectedParent = frmPopupProductOptions.Line.FromSaleRow(dr)
                For Each drChild In drChildList
                    childLines.Add(frmPopupProductOptions.Line.FromSaleRow(drChild))
                Next
                Using popup As New frmPopupProductOptions
                    popup.ParentSaleLine = selectedParent
                    popup.ChildSaleLines = childLines
                    popup.ApplyDefaults = False
                    If popup.ShowDialog(g_objDisplayManager.PrimaryForm) = System.Windows.Forms.DialogResult.OK Then
                        ' On OK the popup's edited child lines are applied under the parent row by
                        ' AddUpdateProductOptions before the recalculation chain, save and form
                        ' refresh.
                        AddUpdateProductOptions(dr, popup.ChildSaleLines)
                        m_smSaleManager.UpdatePriceBreaks()
                        m_smSaleManager.UpdateSaleRowTotals()
                        m_smSaleManager.UpdateSaleTotal()
                        m_smSaleManager.SaveSale(True)
                        UpdateFormState()
                    End If
                End Using
            End Using
        Catch ex As Exception
            HandleError(ex)
        Finally
            UsesScanner = True
        End Try
    End Sub

#End Region

End Class
