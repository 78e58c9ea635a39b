Imports System.Data.SqlClient
Imports Valtatia.Logging
Imports GalneVan.dsSaleEntry

Partial Public Class frmSaleSalesScreen
    Inherits SaleFormBase

#Region "Start-up, closing and errors"

    ''' <summary>
    ''' The second phase of start-up, posted by Load: resumes the sale this operator left
    ''' incomplete, if another till does not hold it.
    ''' </summary>
    Private Sub SecondPhaseStartup()
        Try
            Dim lngSaleID As Long = BusinessLogic.GetOperatorIncompleteSale(CShort(g_intOperatorCode))
            If lngSaleID >= 0 AndAlso m_smSaleManager.Sale Is Nothing AndAlso PosSync.RequestSaleLoad(lngSaleID) Then LoadSale(lngSaleID)
            UpdateFormState()
            Log.LogDebug("Screens", "Sales screen 2nd phase startup complete")
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Sub frmSaleSalesScreen_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        timTableTimer.Enabled = False
        tmTimeout.Enabled = False
        Try
            ' The sale stays stored, so it is resumed at the next log-on.
            UnloadSale(True)
        Catch ex As Exception
            Log.LogError("Error unloading the sale on closing the sale screen", ex)
        End Try
        LoyaltyAppManager.Shutdown()
    End Sub

    Private Sub frmSaleSalesScreen_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' PosSync sends its events to the newest live proxy only, so this one must go.
        m_psSync?.Dispose()
        m_psSync = Nothing
        tmTimeout.Dispose()
    End Sub

    ''' <summary>
    ''' After a handled error the screen reloads the sale from the database, or goes idle when it
    ''' is gone, then reports the error.
    ''' </summary>
    Private Sub HandleError(ex As Exception)
        Try
            Dim lngSaleID As Long? = m_smSaleManager?.Sale?.fldSaleID
            SaleDisplayClearRows()
            If m_smSaleManager IsNot Nothing Then m_smSaleManager.Sale = Nothing
            If lngSaleID.HasValue Then LoadSale(lngSaleID.Value)
            If m_smSaleManager?.Sale Is Nothing Then ApplicationMessager.OnSaleIdle()
            ClearInputs()
            UpdateFormState()
        Catch exError As Exception
            Log.LogFatal("Fatal error in sales screen", ex)
            HandleFatalError(ex)
        End Try

        Log.LogError("Recoverable error in sales screen", ex)
        HandleRecoverableError(ex)
    End Sub

#End Region

#Region "Sale"

    Private Sub MakeSureSaleExists()
        If m_smSaleManager.Sale Is Nothing Then m_smSaleManager.CreateSale()
    End Sub

    ''' <summary>
    ''' Puts the sale away: saved first with blnSave, and released to the other tills.
    ''' </summary>
    Private Sub UnloadSale(blnSave As Boolean)
        UnloadSaleInternal(blnSave)
        ClearInputs()
        UpdateFormState()
    End Sub

    Private Sub UnloadSaleInternal(blnSave As Boolean)
        If m_smSaleManager.Sale IsNot Nothing Then
            If blnSave Then
                m_smSaleManager.UpdatePriceBreaks()
                m_smSaleManager.UpdateSaleRowTotals()
                m_smSaleManager.UpdateSaleTotal()
                m_smSaleManager.SaveSale(True)
            End If
            PosSync.OnUnloadSale()
        End If
        m_smSaleManager.Sale = Nothing
        m_smSaleManager.CurrentLoyaltyCard = Nothing
        m_smSaleManager.EberUser = Nothing
        m_smSaleManager.CurrentSaleCustomer = m_smSaleManager.DefaultSaleCustomer
        m_smSaleManager.Postcode = String.Empty
        SaleDisplayClearRows()
        m_smSaleManager.UpdateSaleTotal()
        If Config.EnableRestarauntMode Then rtiTables.SelectedTable = Nothing
    End Sub

    Private Sub SaleDisplayClearRows()
        m_smSaleManager?.DsSale.dtSaleLines.Clear()
    End Sub

    ''' <summary>
    ''' Line buttons need a selected line; tender, suspend, discount, notes and cancel need a sale;
    ''' the invoice button needs none.
    ''' </summary>
    Private Sub UpdateFormState()
        Dim blnSale As Boolean = m_smSaleManager?.Sale IsNot Nothing
        Dim blnLines As Boolean = blnSale AndAlso m_smSaleManager.DsSale.dtSaleLines.Count > 0
        Dim blnRow As Boolean = sdoSaleLines.SelectedRootRow IsNot Nothing

        For Each pbaAction In {PosButtonAction.DeleteRow, PosButtonAction.ChangeQuantity, PosButtonAction.ChangePrice, PosButtonAction.RefundLine, PosButtonAction.LineNotes, PosButtonAction.ProductOptions, PosButtonAction.AddAmount}
            pbpButtons.Item(pbaAction).Enabled = blnRow
        Next
        For Each pbaAction In {PosButtonAction.SaleDiscount, PosButtonAction.SaleNotes, PosButtonAction.CancelSale, PosButtonAction.UnloadAndPrintBarcode}
            pbpButtons.Item(pbaAction).Enabled = blnSale
        Next
        pbpButtons.Item(PosButtonAction.Tender).Enabled = blnLines
        ' An invoice is paid as a sale of its own (frmPopupProcessInvoice), so only between sales.
        pbpButtons.Item(PosButtonAction.ProcessInvoice).Enabled = Not blnSale
        pbpButtons.Item(PosButtonAction.SuspendResume).Text = If(blnSale, "Suspend Sale", "Resume Sale")
        pbpButtons.Item(PosButtonAction.CancelEntry).Enabled = Not String.IsNullOrEmpty(sdoSaleLines.Item(sdcBarcode))
        If Config.EnableRestarauntMode Then pbpButtons.Item(PosButtonAction.PrintLabel).Enabled = blnLines
        rtiTables.SetTableEnabled = True
        rtiTables.NewSaleEnabled = blnLines
        mnuSaleToWaste.Enabled = blnLines
    End Sub

#End Region

#Region "Lines"

    Private Sub DeleteRow(dr As dtSaleLinesRow, blnIncludeChildren As Boolean)
        m_smSaleManager.RemoveRow(dr, blnIncludeChildren)
    End Sub

    ''' <summary>
    ''' Sets a line's weight (weight-based lines) or quantity, keeping its price per item and its
    ''' original price.
    ''' </summary>
    Private Sub ChangeSaleLineAmount(dr As dtSaleLinesRow, decNewAmount As Decimal)
        Dim pAmount As New Pricing(dr.Quantity, dr.Weight, dr.WeightBased, dr.Taxable)
        Dim pOriginal As New Pricing(dr.Quantity, dr.Weight, dr.WeightBased, dr.Taxable)
        pAmount.PricePerItemExTax = dr.PricePerItem
        pOriginal.PricePerItemExTax = dr.OrigPricePerItem

        If dr.WeightBased Then
            pAmount.Weight = decNewAmount
            pOriginal.Weight = decNewAmount
            dr.ManualWeight = True
        Else
            pAmount.Quantity = CInt(decNewAmount)
            pOriginal.Quantity = CInt(decNewAmount)
        End If

        m_smSaleManager.SaleDisplayUpdateLine(dr.Index, dr.ProductCode, dr.Barcode, dr.Description, dr.WeightBased, dr.Taxable, pAmount.Quantity, pAmount.Weight, pAmount.PricePerItemExTax, pAmount.TaxPerItem, pOriginal.PricePerItemExTax, pOriginal.TaxPerItem, pAmount.PricePerUnitIncTax, dr.ManualWeight, dr.ManualPrice, dr.IsWeightCalculated, If(dr.IsMetaGiftCardIDNull, CType(Nothing, Integer?), dr.MetaGiftCardID), If(dr.IsMetaGiftCardCodeNull, Nothing, dr.MetaGiftCardCode), pAmount.PricePerUnitIncTax, pAmount.TaxPerItem, If(dr.IsPrintedNull, CType(Nothing, Boolean?), dr.Printed), False)
    End Sub

    ''' <summary>
    ''' Adds decAmount to a line's weight (weight-based lines) or quantity.
    ''' </summary>
    Private Sub AddSaleLineAmount(dr As dtSaleLinesRow, decAmount As Decimal)
        ChangeSaleLineAmount(dr, If(dr.WeightBased, dr.Weight, CDec(dr.Quantity)) + decAmount)
    End Sub

    ''' <summary>
    ''' Replaces a kit by its items: each becomes a line of its own at its product's price, under
    ''' the kit's parent (or at the top), and the kit line goes. False, changing nothing, when an
    ''' item's product is no longer on file.
    ''' </summary>
    Private Function DeconstructKit(drKit As dtSaleLinesRow) As Boolean
        If drKit Is Nothing Then Return False
        Dim lstItems As List(Of dtSaleLinesRow) = (From dr In m_smSaleManager.DsSale.dtSaleLines Where dr.RowState <> DataRowState.Deleted AndAlso Not dr.IsParentIndexNull AndAlso dr.ParentIndex = drKit.Index).ToList
        If lstItems.Any(Function(i) Not Cache.ProductsByCode.ContainsKey(i.ProductCode)) Then Return False

        For Each drItem In lstItems
            Dim pProduct As Product = Cache.ProductsByCode(drItem.ProductCode)
            Dim pPricing As New Pricing(drItem.Quantity * drKit.Quantity, drItem.Weight, drItem.WeightBased, drItem.Taxable, pProduct.PricePerUnitExTax)
            If drKit.IsParentIndexNull Then drItem.SetParentIndexNull() Else drItem.ParentIndex = drKit.ParentIndex
            drItem.SetPosKitIDNull()
            drItem.SetPosKitItemIDNull()
            m_smSaleManager.SaleDisplayUpdateLine(drItem.Index, drItem.ProductCode, drItem.Barcode, drItem.Description, drItem.WeightBased, drItem.Taxable, pPricing.Quantity, pPricing.Weight, pPricing.PricePerItemExTax, pPricing.TaxPerItem, pPricing.PricePerItemExTax, pPricing.TaxPerItem, pPricing.PricePerUnitIncTax, drItem.ManualWeight, drItem.ManualPrice, drItem.IsWeightCalculated, Nothing, Nothing, pPricing.PricePerUnitIncTax, pPricing.TaxPerItem, If(drItem.IsPrintedNull, CType(Nothing, Boolean?), drItem.Printed), False)
        Next
        m_smSaleManager.RemoveRow(drKit, False)
        Return True
    End Function

    ''' <summary>
    ''' Turns the lines that a kit found (PosKitProcessor) into the kit: a kit line at the kit price
    ''' times the number of kits, with the items as its lines at no charge, taken off the lines they
    ''' came from.
    ''' </summary>
    Private Sub ApplyAutoKit(pkueKit As PosKitUsageEntry)
        Dim pKitProduct As Product = If(Cache.ProductsByCode.ContainsKey(pkueKit.KitProductCode), Cache.ProductsByCode(pkueKit.KitProductCode), Nothing)
        Dim intKits As Integer = CInt(pkueKit.KitQuantity)
        If pKitProduct Is Nothing OrElse intKits <= 0 Then Exit Sub

        Dim drKit As dtSaleLinesRow = m_smSaleManager.AddProduct(pKitProduct, Nothing, Nothing, Nothing, Pricing.FromItemPrice(intKits, pKitProduct.FixWeight, False, pKitProduct.Taxable, pkueKit.PosKit.Price, True), False, True, False, False, Nothing, False)
        drKit.PosKitID = pkueKit.ID

        For Each pkiueItem In pkueKit.Items
            Dim drSource As dtSaleLinesRow = pkiueItem.LineItem.SaleLineRow
            Dim intUsed As Integer = CInt(pkiueItem.Quantity)
            Dim drItem As dtSaleLinesRow = m_smSaleManager.AddProduct(pkiueItem.LineItem.Product, Nothing, Nothing, drSource.Description, Pricing.FromItemPrice(intUsed \ intKits, drSource.Weight, drSource.WeightBased, drSource.Taxable, 0D, False), False, True, False, False, Nothing, False)
            drItem.ParentIndex = drKit.Index
            drItem.PosKitID = pkueKit.ID
            drItem.PosKitItemID = pkiueItem.PosKitItem.ID

            If drSource.Quantity - intUsed <= 0 Then
                m_smSaleManager.RemoveRow(drSource, True)
            Else
                ChangeSaleLineAmount(drSource, drSource.Quantity - intUsed)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Opens the options popup for a product just added, when it has options or add-ons.
    ''' </summary>
    Private Sub MaybeHandleProductOptionSelection(pProduct As Product)
        If Not Config.EnableProductOptionsAddons OrElse pProduct Is Nothing Then Exit Sub
        Dim dr As dtSaleLinesRow = sdoSaleLines.SelectedRootRow
        If dr Is Nothing OrElse dr.ProductCode <> pProduct.ProductCode Then Exit Sub
        If Not (Cache.ProductOptionsByCode.Contains(pProduct.ProductCode) OrElse Cache.ProductAddonByCode.Contains(pProduct.ProductCode)) Then Exit Sub

        Using tmTimeout.AcquireDisableHandle
            Using popup As New frmPopupProductOptions
                popup.ParentSaleLine = frmPopupProductOptions.Line.FromSaleRow(dr)
                popup.ChildSaleLines = New List(Of frmPopupProductOptions.Line)
                popup.ApplyDefaults = True
                If popup.ShowDialog(g_objDisplayManager.PrimaryForm) = DialogResult.OK Then AddUpdateProductOptions(dr, popup.ChildSaleLines)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Makes the lines under drParent the chosen option and add-on lines: lines no longer chosen go,
    ''' the others are added or updated.
    ''' </summary>
    Private Sub AddUpdateProductOptions(drParent As dtSaleLinesRow, lstChildLines As List(Of frmPopupProductOptions.Line))
        For Each drOld In (From dr In m_smSaleManager.DsSale.dtSaleLines Where dr.RowState <> DataRowState.Deleted AndAlso Not dr.IsParentIndexNull AndAlso dr.ParentIndex = drParent.Index).ToList
            m_smSaleManager.RemoveRow(drOld, True)
        Next
        For Each lChild In lstChildLines
            Dim drNew As dtSaleLinesRow = m_smSaleManager.DsSale.dtSaleLines.NewdtSaleLinesRow
            lChild.UpdateSaleRow(drParent.SaleID, m_smSaleManager.GetNextSaleRowIndex(), drParent.Index, drNew)
            m_smSaleManager.DsSale.dtSaleLines.AdddtSaleLinesRow(drNew)
        Next
    End Sub

#End Region

#Region "Hot cashier, dockets, transfer"

    Private Sub ActionHotCashier()
        ' Logged off first, the leaving cashier keeps the sale and its total on the sync server.
        PosSync.OnLogOffOperator()
        UnloadSale(True)
        DoHotCashierInternal()
    End Sub

    ''' <summary>
    ''' Lets the next cashier take over the till, resuming the sale that cashier left open.
    ''' </summary>
    Private Sub DoHotCashierInternal()
        If m_blnHotCashierSelectActive Then Exit Sub
        m_blnHotCashierSelectActive = True
        Try
            Using tmTimeout.AcquireDisableHandle
                Using frmPopup As New frmPopupHotCashier
                    If frmPopup.ShowDialog(g_objDisplayManager.PrimaryForm) = DialogResult.OK Then
                        BusinessLogic.SetOperator(frmPopup.OperatorCode)
                        g_objDisplayManager.UpdateStatusDisplay()
                        If frmPopup.SaleID >= 0 Then LoadSale(frmPopup.SaleID)
                    End If
                End Using
            End Using
            UpdateFormState()
        Finally
            m_blnHotCashierSelectActive = False
        End Try
    End Sub

    ''' <summary>
    ''' Prints the sale's transfer docket, whose barcode loads it on any till, and puts it away.
    ''' </summary>
    Private Sub ActionUnloadAndPrintBarcode()
        Try
            If m_smSaleManager.Sale Is Nothing Then Exit Sub
            Dim lngSaleID As Long = m_smSaleManager.Sale.fldSaleID
            UnloadSale(True)
            BusinessLogic.PrintSaleTransfer(lngSaleID, Me)
            ApplicationMessager.OnSaleSuspend(lngSaleID)
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the lines not yet printed to the product (kitchen) printers and marks them printed.
    ''' </summary>
    Private Sub PrintProductDocket()
        If m_smSaleManager.Sale Is Nothing Then Exit Sub
        m_smSaleManager.SaveSale(True)
        Dim scSale As Sale = Sale.Load(m_smSaleManager.Sale.fldSaleID)
        Dim lstUnprinted As List(Of dtSaleLinesRow) = (From dr In m_smSaleManager.DsSale.dtSaleLines Where dr.RowState <> DataRowState.Deleted AndAlso (dr.IsPrintedNull OrElse Not dr.Printed)).ToList
        Dim lstLines As List(Of SaleLine) = scSale.SaleLines.Where(Function(l) lstUnprinted.Any(Function(dr) dr.Index = l.Index)).ToList
        If lstLines.Count = 0 Then Exit Sub
        PrintToProductPrinters(lstLines, scSale)
        For Each dr In lstUnprinted
            dr.Printed = True
        Next
        m_smSaleManager.SaveSale(True)
    End Sub

#End Region

#Region "Handlers"

    Private Sub butCustomer_Click(sender As Object, e As EventArgs) Handles butCustomer.Click
        Using tmTimeout.AcquireDisableHandle
            Try
                UsesScanner = False
                Using frmPopup As New frmPopupCustomerSelect
                    frmPopup.Customer = m_smSaleManager.CurrentSaleCustomer
                    If frmPopup.ShowDialog(g_objDisplayManager.PrimaryForm) = DialogResult.OK Then
                        MakeSureSaleExists()
                        m_smSaleManager.CurrentSaleCustomer = If(frmPopup.Customer, m_smSaleManager.DefaultSaleCustomer)
                        m_smSaleManager.UpdatePriceBreaks()
                        m_smSaleManager.UpdateSaleRowTotals()
                        m_smSaleManager.UpdateSaleTotal()
                        m_smSaleManager.SaveSale(True)
                        UpdateFormState()
                    End If
                End Using
            Catch ex As Exception
                HandleError(ex)
            Finally
                UsesScanner = True
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Sends the whole sale to wastage with a reason: its lines leave stock as wastage, and the
    ''' sale is cancelled rather than sold.
    ''' </summary>
    Private Sub mnuSaleToWaste_Click(sender As Object, e As EventArgs) Handles mnuSaleToWaste.Click
        Using tmTimeout.AcquireDisableHandle
            Try
                UsesScanner = False
                If m_smSaleManager.Sale Is Nothing Then Exit Sub
                If MessageBox.Show(g_objDisplayManager.PrimaryForm, "Send every line of this sale to wastage?", "Send Sale to Wastage", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Exit Sub
                Using frmPopup As New frmPopupWastageReason
                    If frmPopup.ShowDialog(g_objDisplayManager.PrimaryForm) <> DialogResult.OK Then Exit Sub
                    m_smSaleManager.UpdatePriceBreaks()
                    m_smSaleManager.UpdateSaleRowTotals()
                    m_smSaleManager.UpdateSaleTotal()
                    m_smSaleManager.Sale.SaleNotes = "Wastage: " & frmPopup.WastageReason?.ToString
                    m_smSaleManager.SaveSale(True)
                    Using scConnection As New SqlConnection(g_strConnectionString)
                        scConnection.Open()
                        BusinessLogic.RemoveItemsFromStock(m_smSaleManager.Sale.fldSaleID, scConnection)
                        scConnection.Close()
                    End Using
                    m_smSaleManager.CancelSale()
                    UnloadSale(False)
                End Using
            Catch ex As Exception
                HandleError(ex)
            Finally
                UsesScanner = True
            End Try
        End Using
    End Sub

    Private Sub sdoSaleLines_EntryChanged(sender As Object, e As SaleDisplayConfigurableEntry.EntryChangedEventArgs) Handles sdoSaleLines.EntryChanged
        tmTimeout.ResetTimer()
        pbpButtons.Item(PosButtonAction.CancelEntry).Enabled = Not String.IsNullOrEmpty(sdoSaleLines.Item(sdcBarcode))
    End Sub

    Private Sub sdoSaleLines_SelectedRowChanged(sender As Object, e As SaleDisplayConfigurable.SelectedRowChangedEventArgs) Handles sdoSaleLines.SelectedRowChanged
        tmTimeout.ResetTimer()
        UpdateFormState()
    End Sub

    ''' <summary>
    ''' A postcode of four digits is kept for the sale (and stored with it when it exists); anything
    ''' else is refused.
    ''' </summary>
    Private Sub txtPostcode_Validated(sender As Object, e As EventArgs) Handles txtPostcode.Validated
        Dim strPostcode As String = txtPostcode.Text.Trim
        If strPostcode.Length > 0 AndAlso Not System.Text.RegularExpressions.Regex.IsMatch(strPostcode, "^\d{4}$") Then
            ApplicationMessager.OnInvalidInput()
            txtPostcode.Text = m_smSaleManager.Postcode
            Exit Sub
        End If
        m_smSaleManager.Postcode = strPostcode
        If m_smSaleManager.Sale IsNot Nothing Then
            m_smSaleManager.Sale.fldSalePostcode = strPostcode
            m_smSaleManager.SaveSale(False)
        End If
    End Sub

#End Region

#Region "SMS orders"

    ''' <summary>
    ''' Loads an order of the stock system (its [SmsOrder] and [SmsOrderLine] in the SMS database)
    ''' into the sale: one line per order line at the product's price, and the order's ID on the
    ''' sale, so that tender completes the order. An order not on file or already completed, and a
    ''' line whose product is not on file, are told to the operator.
    ''' </summary>
    Private Sub LoadSmsOrder(intOrderID As Integer)
        Try
            Dim lstLines As New List(Of KeyValuePair(Of String, Decimal))
            Using scConnection As New SqlConnection(g_strSmsConnectionString)
                scConnection.Open()
                Using scCommand As New SqlCommand("SELECT [SmsOrderComplete] FROM [SmsOrder] WHERE [SmsOrderID] = @SmsOrderID", scConnection)
                    scCommand.Parameters.Add("@SmsOrderID", SqlDbType.Int).Value = intOrderID
                    Dim objComplete As Object = scCommand.ExecuteScalar()
                    If objComplete Is Nothing OrElse CBool(objComplete) Then
                        MessageBox.Show(g_objDisplayManager.PrimaryForm, If(objComplete Is Nothing, "SMS order " & intOrderID & " was not found.", "SMS order " & intOrderID & " has already been completed."),
                                        "Load Order", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return
                    End If
                End Using
                Using scCommand As New SqlCommand("SELECT [ProductCode], [Quantity] FROM [SmsOrderLine] WHERE [SmsOrderID] = @SmsOrderID ORDER BY [SmsOrderLineID]", scConnection)
                    scCommand.Parameters.Add("@SmsOrderID", SqlDbType.Int).Value = intOrderID
                    Using sdrReader As SqlDataReader = scCommand.ExecuteReader()
                        While sdrReader.Read()
                            lstLines.Add(New KeyValuePair(Of String, Decimal)(sdrReader.GetString(0), sdrReader.GetDecimal(1)))
                        End While
                    End Using
                End Using
            End Using

            MakeSureSaleExists()
            m_smSaleManager.Sale.SmsOrderID = intOrderID
            Dim lstMissing As New List(Of String)
            For Each kvpLine In lstLines
                If Not Cache.ProductsByCode.ContainsKey(kvpLine.Key) Then
                    lstMissing.Add(kvpLine.Key)
                    Continue For
                End If
                Dim pProduct As Product = Cache.ProductsByCode(kvpLine.Key)
                ' A weight-based line orders its weight; any other line a count of items.
                Dim pPricing As Pricing = If(pProduct.WeightBased, New Pricing(1, kvpLine.Value, pProduct), New Pricing(CInt(kvpLine.Value), pProduct.FixWeight, pProduct))
                m_smSaleManager.AddProduct(pProduct, Nothing, Nothing, Nothing, pPricing, False, False, False, False, Nothing, False)
            Next
            m_smSaleManager.UpdatePriceBreaks()
            m_smSaleManager.UpdateSaleRowTotals()
            m_smSaleManager.UpdateSaleTotal()
            m_smSaleManager.SaveSale(True)
            UpdateFormState()

            If lstMissing.Count > 0 Then
                MessageBox.Show(g_objDisplayManager.PrimaryForm, "These products of the order are not on file and were left out: " & String.Join(", ", lstMissing),
                                "Load Order", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Marks the stock system's order as completed by the sale.
    ''' </summary>
    Private Sub CompleteSmsOrder(intOrderID As Integer, lngSaleID As Long)
        Using scConnection As New SqlConnection(g_strSmsConnectionString)
            scConnection.Open()
            Using scCommand As New SqlCommand("UPDATE [SmsOrder] SET [SmsOrderComplete] = 1, [SmsOrderSaleID] = @SaleID WHERE [SmsOrderID] = @SmsOrderID", scConnection)
                scCommand.Parameters.Add("@SaleID", SqlDbType.BigInt).Value = lngSaleID
                scCommand.Parameters.Add("@SmsOrderID", SqlDbType.Int).Value = intOrderID
                scCommand.ExecuteNonQuery()
            End Using
        End Using
    End Sub

#End Region

End Class
