Imports System.Collections.ObjectModel
Imports System.Data.SqlClient

Imports Valtatia.Barcoding
Imports Valtatia.Logging
Imports Valtatia.PosSync
Imports Valtatia.POS.ReceiptEntities
Imports Valtatia.POS.ReceiptRendering
Imports GalneVan.dsSaleEntry

Public Class frmSaleSalesScreenMenu
    Inherits SaleFormBase

    '*********************************************************************************************************
    ' ********************************************* Constants ********************************************
    '*********************************************************************************************************
    ' * There is a weird bug 
    ' * We have to limit the number of products shown so that combox box does string searches on the list for each
    ' * key stroke.
    ' * There appears to be an issue with the algo used to do this when the list is over a certain size
    ' * and the first letter typed was say "U"
    ' * Then it will be sort of like the following
    ' * Start with "U"
    ' * Search for "U" 
    ' * Search for "Ua"
    ' * Search for "Uah"
    ' * Search for "Ua"
    ' * Search for "Uah"
    ' * I think the last two happen due to some tokenizing. This is to find other candidates for the correct item probably. 
    ' * The last two will stop being called if the entire string is turned into a token the first time. 
    ' * As of the writing of this limiting the list to 200 still has this problem, but less since once a the entire 
    ' * string is converted. and the list no longer has more candidates.
    Private Const PRODUCT_LIST_LIMIT As Integer = 200


    '*********************************************************************************************************
    ' ********************************************* Private Fields ***************************************
    '*********************************************************************************************************

    ' *********** Reference Handles *************
    ' *** SaleID ***
    ' * The primary key for the sale.
    ' *** m_sSale ***
    ' * A reference to the sale
    Private m_sSale As DbPcsSale
    ''' <summary>
    ''' The lines shown by sdmSale. Every line edit goes through this table and is mirrored to the
    ''' stored sale lines.
    ''' </summary>
    Private m_dtSaleLines As dtSaleLinesDataTable

    ' *********** Caching  *************
    ' *** m_lDiscountType ***
    ' * A Lookup of all discount types 
    ' * Used so that it is quick to apply the active discount.
    ' * This is to keep it easy to look up a single discount when a different
    ' * discount is chosen as the active discount  
    Private m_lDiscountType As Lookup(Of Long, DbPcsDiscountType)

    ' *********** Product & Category Menus *************
    ' *** m_lstProductCategories ***
    ' * The categories to display
    Private m_lstProductCategories As List(Of DbPcsProductCategory)
    ' *** m_ocDisplayedProducts ***
    ' * The Products to display
    Private m_ocDisplayedProducts As ObservableCollection(Of DbPcsProduct)
    ' *** m_lstPosKits ***
    ' * The Kits to display
    Private m_lstPosKits As List(Of DbPcsPosKit)

    ' *********** Lock Timer *************
    ' *** m_dtLastActivity ***
    ' * The datetime of the last staff activity. Used to implement lock timer
    Private m_dtLastActivityUTC As DateTime

    ' *** m_blnTimeoutDisabled ***
    ' * Is the timeout disabled at the moment
    Private m_blnTimeoutDisabled As Boolean = True

    ' *************Gift card related *************
    ' *** m_gcGiftCard ***
    ' * The giftcard being sold
    Private m_gcGiftCard As GiftCard


    '*********************************************************************************************************
    ' ********************************************* Initialization ***************************************
    '*********************************************************************************************************
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' -1 means no sale is loaded.
    ''' </summary>
    Public Property SaleID As Long = -1

    ''' <summary>
    ''' Order matters here. The line table is bound before anything adds rows. Discount types are
    ''' loaded before LoadSale because UpdateSaleTotal reads them. CheckForIncompleteTransaction
    ''' needs the lines that LoadSale loads.
    ''' </summary>
    Private Sub frmSaleSalesScreenMenu_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' * Load the form.
        Try
            ' * Prepare the locking mechanisms
            m_dtLastActivityUTC = DateTime.UtcNow
            ' The idle timeout stays off while loading so the timer cannot log out mid-load.
            ' Finally turns it back on with a fresh activity time, including after an error.
            m_blnTimeoutDisabled = True

            ' * Initialize sale table.
            m_dtSaleLines = New dsSaleEntry.dtSaleLinesDataTable
            ' sdmSale shows m_dtSaleLines directly, so every row change below appears on screen
            ' without a separate refresh.
            sdmSale.SaleLinesTable = m_dtSaleLines

            ConfigureControlSizes()

            ' * Set up display controls
            ' * Set up discount options
            LoadDiscountTypes()

            ' Load the products
            LoadProducts()
            LoadCategories()
            LoadKits()

            ' Paired with Shutdown in the Closing handler.
            LoyaltyAppManager.Initialize()

            ' Set permissions
            butCashDrawer.Enabled = PermissionSet.CanGetPermission(PermissionEnum.AllowCashDrawer, g_psOperatorPermissions)

            ' Set the page
            mpcPager.SelectedPage = mppProducts

            ' Finally load the sale.
            ' * There can be an old sale eg. a cancelled payment
            ' * When the application is first started.
            ' * Just double check that there is no other sale in progress 
            ' * that has not yet been paid or cancelled
            LoadSale()

            CheckForIncompleteTransaction()

        Catch ex As Exception
            ' * Try not to fall over for an error. 
            HandleError(ex)
        Finally
            ' * Set the page states correctly
            UsesScanner = True

            ' * Clear the lock and reset the lock time
            m_dtLastActivityUTC = DateTime.UtcNow
            m_blnTimeoutDisabled = False
        End Try
    End Sub

    Private Sub frmSaleSalesScreenMenu_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        LoyaltyAppManager.Shutdown()
    End Sub

    '*********************************************************************************************************
    ' ******************************************* Sale Load & Save *****************************************
    '*********************************************************************************************************
    Public Sub LoadSale()
        ' *** LoadSale ***
        ' * This forms a Load Sale control.
        ' **************
        ' * Load the sale,
        ' * Update the interface,
        ' * Resume the Sale.
        ' **************

        ' *********** Load The Sale *************

        PopulateSale()
        ' Set the sale total
        UpdateSaleTotal()

        ' If the sale was loaded while it was in payment then
        ' it is no longer in payment and it should be cancelled.
        If Not String.IsNullOrEmpty(m_sSale.fldSaleInTender) AndAlso m_sSale.fldSaleInTender.Equals(Settings.TerminalName, StringComparison.OrdinalIgnoreCase) Then
            ' Only a mark left by this terminal is cleared; a sale in payment on another terminal
            ' keeps its mark. This runs when the form loads, so a mark found here belongs to a
            ' payment that never finished. m_sSale must be loaded, which needs SaleID to be set
            ' before the form loads.
            m_sSale.fldSaleInTender = Nothing
            Using objDBCon As New SqlClient.SqlConnection(g_strConnectionString)
                objDBCon.Open()
                m_sSale.Save(objDBCon)
                objDBCon.Close()
            End Using
        End If

        ' OK, we have In Progress Sale. Resume it. 
        ApplicationMessager.OnSaleResume(SaleID)

        UpdateFormState()
    End Sub

    ''' <summary>
    ''' Runs after LoadSale on form load. If this terminal is flagged as in EFTPOS, or payments on
    ''' this sale already total something other than zero, staff are taken straight back to tender.
    ''' </summary>
    Private Sub CheckForIncompleteTransaction()
        ' *** CheckForIncompleteTransaction ***
        ' * Check if there is a noncomplete/noncancelled transaction that has amounts paid on it.
        ' *************************************
        ' * HACK:
        ' * This was put in to fix an issue where credit card is charged
        ' * but the software was closed down before the sale was completed
        ' * By the end of that process the "InProgress" should have been turned off.
        ' **************************************

        ' *********** Check For Incomplete Sale  *************
        ' * Check to see if we are "InEftpos".
        ' * + OR Amount If we have a lock scenario.
        Dim decSaleTotal As Decimal
        Using conDB As New SqlConnection(g_strConnectionString)
            conDB.Open()
            decSaleTotal = DbPcsPosPaymentsTransaction.GetSaleTotal(SaleID, conDB)
            conDB.Close()
        End Using
        ' Both conditions are always evaluated, and the payment total above is read in either
        ' case.
        If Settings.InEftpos Or decSaleTotal <> 0D Then
            ' * Also try to Autokit so that 
            ' * the Buttons work as expected 
            If Config.EnableAutoKitting Then
                ' Autokitting runs first, as it does on the Tender button, so the total sent to
                ' tender is worked out the same way.
                PosKits.LoadKits()
                Dim lstKitsMatched As List(Of KitSearchMatch) = PosKits.GetMatches(Me.m_dtSaleLines)
                If lstKitsMatched.Count > 0 Then
                    For Each ksmKit As KitSearchMatch In lstKitsMatched
                        ApplyAutoKit(ksmKit)
                    Next
                    ' Autokit rows are appended at the end. This renumbers them so each kit sits
                    ' in one run with its items.
                    ConsolidateSaleIndexes()
                End If
            End If

            ' The line total recomputed after autokitting, not the payment total read above, is
            ' what gets tendered.
            decSaleTotal = UpdateSaleTotal()
            DoTender(decSaleTotal)
        End If
    End Sub

    ''' <summary>
    ''' Loads the sale row and its lines when SaleID is 0 or more; otherwise m_sSale becomes
    ''' Nothing. SaleDisplayPopulateSale clears the table first, so calling this again does not
    ''' duplicate rows.
    ''' </summary>
    Private Sub PopulateSale()
        ' *** PopulateSale ***
        ' * Given a sale ID Populate it.
        ' ***
        ' * Refresh the sale entry fields
        ' * Note: This will cause SaleEntry_TextChanged to be fired a couple of times.
        ' * Turn off the select all map on focus for the head of tables
        ' *** Explanation ***
        ' * Field Changed events
        If SaleID >= 0 Then
            Cache.BackgroundRefresh()

            Using objDBCon As New SqlClient.SqlConnection(g_strConnectionString)
                objDBCon.Open()
                ' * Load the sale
                m_sSale = DbPcsSale.LoadByID(SaleID, objDBCon)
                objDBCon.Close()
            End Using
            SaleDisplayPopulateSale()
            UpdateSaleTotal()

        Else
            ' * No Sale Open
            m_sSale = Nothing
        End If

        ' * Update the form state
        UpdateFormState()

    End Sub

    ''' <summary>
    ''' Cancels the sale in the database and notifies the displays only when a sale ID is set. The
    ''' form is reset in every case.
    ''' </summary>
    Private Sub AbortSale()
        ' *************************
        ' **Description**
        ' * This forms a cancel sale control.
        ' *************************
        ' * Reason:
        ' * Cancel the sale
        ' * Can't just use Unload sale.
        If SaleID >= 0 Then
            BusinessLogic.CancelSale(SaleID)
            ApplicationMessager.OnSaleCancelled(SaleID)
        End If

        UnloadSale()

    End Sub

    ''' <summary>
    ''' Resets the form to no sale: SaleID becomes -1, the sale object is cleared and the line table
    ''' is emptied. Nothing is written to the database here.
    ''' </summary>
    Private Sub UnloadSale()
        ' *** UnloadSale ***
        ' * Close the sale, reset the form 
        ' **************

        ' *********** Close The sale *************
        SaleID = -1
        m_sSale = Nothing

        ' *********** Clear The Order Table *************
        SaleDisplayClearRows()

        ' *********** Reset The Form *************
        ApplicationMessager.OnSaleIdle()
    End Sub

    ''' <summary>
    ''' Row buttons need a selected row, and Tender needs at least one line. Cancel is always
    ''' enabled. Sale Discount and Suspend are not handled here.
    ''' </summary>
    Private Sub UpdateFormState()
        ' *** UpdateFormState ***
        ' * Update the state of the form depending on whether there is a sale open
        ' * or if there is an item selected for delete etc.
        ' ********************
        ' *********** Status of Controls and indicator Lights *************
        Dim posSelectedRow As dtSaleLinesRow = sdmSale.SelectedRow
        Dim blnSelectedRow As Boolean = posSelectedRow IsNot Nothing
        Dim blnBasketHasRow As Boolean = (m_dtSaleLines.Count > 0)
        butDelete.Enabled = blnSelectedRow
        butQuantity.Enabled = blnSelectedRow
        butCancelSale.Enabled = True ' * No limitation on cancel sale.
        butRefund.Enabled = blnSelectedRow
        butPriceChange.Enabled = blnSelectedRow
        butTender.Enabled = blnBasketHasRow
    End Sub

    ''' <summary>
    ''' Runs before the menus are filled, so buttons are built at the configured sizes. Kit item
    ''' buttons use the product button size.
    ''' </summary>
    Private Sub ConfigureControlSizes()
        pmMenu.ButtonWidth = Config.ProductButtonWidth
        pmMenu.ButtonHeight = Config.ProductButtonHeight
        kisKitEdit.ButtonWidth = Config.ProductButtonWidth
        kisKitEdit.ButtonHeight = Config.ProductButtonHeight
        clCategories.ControlHeight = Config.CategoryButtonHeight
        clCategories.Width = Config.CategoryButtonWidth
        kmKits.ButtonWidth = Config.KitButtonWidth
        kmKits.ButtonHeight = Config.KitButtonHeight
    End Sub

    '*********************************************************************************************************
    ' ****************************************** Field Change Events ***************************************
    '*********************************************************************************************************
    Private Sub SaleEntry_TextChanged(sender As Object, e As EventArgs)
        ' *** Text_Changed ***
        ' * Has to Handle all the text changed events for head of Table
        ' * Calculate total order amount only after
        ' * The current line is valid. i.e. not currently being edited.
        ' *************************
        m_dtLastActivityUTC = DateTime.UtcNow
        UpdateFormState()

    End Sub

    ''' <summary>
    ''' Adds a product picked from the product search. GIFTCARD and ADDGIFTCARD, matched
    ''' case-insensitively, open the gift card dialog instead, and nothing is added if it is
    ''' cancelled. The scanner state in force on entry is restored in Finally, even when the error
    ''' is rethrown.
    ''' </summary>
    Private Sub ProductBarcodeEntered(pProduct As Product)
        ' *** ProductBarcodeScanned ***
        ' * The barcode has been created as a product 
        ' * and is ready to be used.
        ' ********************
        Dim blnUsesScanner As Boolean = UsesScanner
        Try
            ' *********** Discount.
            If pProduct.ProductCode.ToUpper.Equals("GIFTCARD") Then
                UsesScanner = False
                Using frmPopup As New frmPopupGiftCard
                    frmPopup.Mode = frmPopupGiftCard.GiftCardMode.BuyingCard
                    If frmPopup.ShowDialog(g_objDisplayManager.PrimaryForm) = Windows.Forms.DialogResult.OK Then

                        m_gcGiftCard = frmPopup.GiftCard

                        If m_gcGiftCard.IsVariable Then
                            ' A variable card always goes at the end of the sale; a fixed card and
                            ' ordinary products go after the selected row.
                            AddProduct(pProduct, Nothing, Nothing, 1, 0D, frmPopup.Amount, False, pProduct.Taxable, False, False, False, False, frmPopup.GiftCard)
                        Else
                            ' * Needs to be called to make sure sale is ok to insert at thsi time.
                            ' * and the insertion index is not changed afterwards.
                            Dim intInsertIndex As Integer? = GetInsertIndex()
                            AddProduct(pProduct, intInsertIndex, Nothing, 1, 0D, frmPopup.GiftCard.InitialValue, False, pProduct.Taxable, False, False, False, False, frmPopup.GiftCard)
                        End If
                    End If

                End Using

            ElseIf pProduct.ProductCode.ToUpper.Equals("ADDGIFTCARD") Then
                UsesScanner = False
                Using frmPopup As New frmPopupGiftCard
                    frmPopup.Mode = frmPopupGiftCard.GiftCardMode.ToppingUpCard
                    If frmPopup.ShowDialog(g_objDisplayManager.PrimaryForm) = Windows.Forms.DialogResult.OK Then
                        m_gcGiftCard = frmPopup.GiftCard
                        AddProduct(pProduct, Nothing, Nothing, 1, 0D, frmPopup.Amount, False, pProduct.Taxable, False, False, False, False, frmPopup.GiftCard)
                    End If
                End Using
            Else
                Dim intInsertIndex As Integer? = GetInsertIndex()

                ' The price is passed as ex-tax, together with the product's fixed weight and
                ' weight-based flag.
                AddProduct(pProduct, intInsertIndex, Nothing, 1, pProduct.FixWeight, pProduct.PricePerUnitExTax, pProduct.WeightBased, False, False, False, False, False, Nothing)
            End If

        Catch ex As Exception
            ' Rethrows with the original stack, leaving the caller to handle it.
            Throw

        Finally
            ' Set focus back to the barcode entry.
            UsesScanner = blnUsesScanner

        End Try
    End Sub

    ''' <summary>
    ''' The click is ignored when the product code is not in Cache.ProductsByCode. Price, fixed
    ''' weight and weight flag come from the menu's row, and the price is taken as ex-tax.
    ''' </summary>
    Private Sub pmMenu_ProductClicked(sender As Object, e As ProductMenu.ProductClickedEventArgs) Handles pmMenu.ProductClicked
        Dim pProduct As Product
        pProduct = If(Cache.ProductsByCode.ContainsKey(e.Product.fldProductCode), Cache.ProductsByCode(e.Product.fldProductCode), Nothing)
        If pProduct IsNot Nothing Then
            Dim intInsertIndex As Integer? = GetInsertIndex()
            AddProduct(pProduct, intInsertIndex, Nothing, 1, e.Product.fldProductFixWeight.Value, e.Product.fldProductPrice.Value, e.Product.fldProductWeightBase.Value, False, False, False, False, False, Nothing)
        End If

    End Sub

    Private Sub kmKits_KitClicked(sender As Object, e As KitMenu.KitClickedEventArgs) Handles kmKits.KitClicked
        AddKit(e.Kit, GetInsertIndex)
    End Sub

    '*********************************************************************************************************
    ' ********************************************* Scanning *********************************************
    '*********************************************************************************************************
    Private Sub frmSaleSalesScreen_ScannerData(sender As Object, e As ScannerEventArgs) Handles Me.ScannerData
        ' A scan sets the activity time and stops the idle timeout until handling finishes, since
        ' a scan can open dialogs. Errors are handled here and never reach the scanner source.
        Try
            ' * Hande the scanner event 
            ' * Handles retrieval of the concatenated barcode and passing it out as a standard barcode event
            ' * Clear the lock and reset the lock time
            m_dtLastActivityUTC = DateTime.UtcNow
            m_blnTimeoutDisabled = True

            ' A markdown barcode changes the selected row instead of adding a line.
            Dim bcScanned As BarcodeData = BarcodeData.DecodeBarcode(e.ScannerData, e.Symbology)

            ' * Add the barcode to the data
            If bcScanned.IsMarkDown Then
                AddMarkDown(bcScanned.Price.Value, bcScanned.IsPercentage)
            Else
                ' * Product Scanned
                Dim pProduct As Product
                pProduct = bcScanned.Product

                If pProduct IsNot Nothing Then
                    ' GIFTCARD and ADDGIFTCARD are matched case-insensitively.
                    If pProduct.ProductCode.ToUpper.Equals("GIFTCARD") Then
                        Dim intInsertIndex As Integer?
                        Using frmPopup As New frmPopupGiftCard
                            frmPopup.Mode = frmPopupGiftCard.GiftCardMode.BuyingCard
                            If frmPopup.ShowDialog(g_objDisplayManager.PrimaryForm) = Windows.Forms.DialogResult.OK Then
                                m_gcGiftCard = frmPopup.GiftCard
                                If Not m_gcGiftCard.IsVariable Then
                                    ' * Needs to be called to make sure sale is ok to insert at thsi time.
                                    ' * and the insertion index is not changed afterwards.
                                    intInsertIndex = GetInsertIndex()
                                    AddProduct(pProduct, intInsertIndex, bcScanned.OriginalBarcode, 1, 0D, frmPopup.GiftCard.InitialValue, False, pProduct.Taxable, False, False, False, False, frmPopup.GiftCard)
                                Else
                                    AddProduct(pProduct, Nothing, bcScanned.OriginalBarcode, 1, 0D, frmPopup.Amount, False, pProduct.Taxable, False, False, False, False, frmPopup.GiftCard)
                                End If
                            End If
                        End Using

                    ElseIf pProduct.ProductCode.ToUpper.Equals("ADDGIFTCARD") Then
                        Using frmPopup As New frmPopupGiftCard
                            frmPopup.Mode = frmPopupGiftCard.GiftCardMode.ToppingUpCard
                            If frmPopup.ShowDialog(g_objDisplayManager.PrimaryForm) = Windows.Forms.DialogResult.OK Then
                                m_gcGiftCard = frmPopup.GiftCard
                                AddProduct(pProduct, Nothing, bcScanned.OriginalBarcode, 1, 0D, frmPopup.Amount, False, pProduct.Taxable, False, False, False, False, frmPopup.GiftCard)
                            End If
                        End Using
                    Else
                        ' Has weight set
                        Dim intInsertIndex As Integer? = GetInsertIndex()

                        ' Precedence is a weight in the barcode first, then a quantity, then a
                        ' plain product scan.
                        If bcScanned.Weight.HasValue Then

                            If bcScanned.Price.HasValue Then
                                ' The barcode price is taken as inc-tax only when the product is
                                ' taxable.
                                AddProduct(pProduct, intInsertIndex, bcScanned.OriginalBarcode, 1, bcScanned.Weight.Value, bcScanned.Price.Value, True, pProduct.Taxable, False, False, False, False, Nothing)
                            Else

                                If pProduct.WeightBased Then
                                    ' With no price in the barcode, a weight-based product is
                                    ' charged unit price × weight; for example, 5.00 per unit at
                                    ' 1.250 gives 6.25. Other products keep their unit price. Both
                                    ' cases are passed as ex-tax.
                                    AddProduct(pProduct, intInsertIndex, bcScanned.OriginalBarcode, 1, bcScanned.Weight.Value, pProduct.PricePerUnitExTax * bcScanned.Weight.Value, True, False, False, False, False, False, Nothing)
                                Else
                                    AddProduct(pProduct, intInsertIndex, bcScanned.OriginalBarcode, 1, bcScanned.Weight.Value, pProduct.PricePerUnitExTax, True, False, False, False, False, False, Nothing)
                                End If
                            End If
                        ElseIf bcScanned.Quantity.HasValue Then
                            If bcScanned.Price.HasValue Then
                                ' The barcode price covers the whole quantity and is split per
                                ' item: 12.00 for 3 gives 4.00 each.
                                AddProduct(pProduct, intInsertIndex, bcScanned.OriginalBarcode, bcScanned.Quantity.Value, 0D, bcScanned.Price.Value / bcScanned.Quantity.Value, False, pProduct.Taxable, False, False, False, False, Nothing)
                            Else
                                AddProduct(pProduct, intInsertIndex, bcScanned.OriginalBarcode, bcScanned.Quantity.Value, 0D, pProduct.PricePerUnitExTax, False, False, False, False, False, False, Nothing)
                            End If

                        Else
                            ' Opening the gap here leaves the index free, so the gap opened again
                            ' inside AddProduct moves nothing.
                            If intInsertIndex.HasValue Then
                                CreateSaleRowGap(intInsertIndex, 1)
                            End If
                            If Config.EnableWeightCalcFromPrice AndAlso pProduct.WeightBased Then
                                If bcScanned.Price.HasValue Then
                                    Dim decWeight As Decimal
                                    ' A price of 0.01 or less gives a weight of 0 instead of
                                    ' dividing by a zero or near-zero price. Example: 7.50 at 2.50
                                    ' per unit gives a weight of 3.
                                    If pProduct.PricePerUnitExTax <= 0.01 Then
                                        decWeight = 0
                                    Else
                                        decWeight = bcScanned.Price.Value / pProduct.PricePerUnitExTax
                                    End If
                                    ' The weight is marked as both manual and calculated. Exit Sub
                                    ' still runs Finally, so the idle timeout is restored.
                                    AddProduct(pProduct, intInsertIndex, bcScanned.OriginalBarcode, 1, decWeight, bcScanned.Price.Value, True, pProduct.Taxable, True, False, False, True, Nothing)
                                    Exit Sub
                                End If
                            End If

                            If bcScanned.Price.HasValue Then
                                AddProduct(pProduct, intInsertIndex, bcScanned.OriginalBarcode, 1, pProduct.FixWeight, bcScanned.Price.Value, False, pProduct.Taxable, False, False, False, False, Nothing)
                            Else
                                AddProduct(pProduct, intInsertIndex, bcScanned.OriginalBarcode, 1, pProduct.FixWeight, pProduct.PricePerUnitExTax, False, False, False, False, False, False, Nothing)
                            End If
                        End If
                    End If
                Else
                    ' * Product not on File
                    ApplicationMessager.OnSaleScanProductNotOnFile()
                    ' An unknown barcode opens the not-found dialog with the raw barcode, and no
                    ' line is added.
                    Using objDlg As New frmPopupProductNotFound(bcScanned.OriginalBarcode)
                        objDlg.ShowDialog(g_objDisplayManager.PrimaryForm)
                    End Using
                End If
            End If
        Catch ex As Exception
            HandleError(ex)
        Finally
            ' * Clear the lock and reset the lock time
            m_dtLastActivityUTC = DateTime.UtcNow
            m_blnTimeoutDisabled = False
        End Try

    End Sub

    '*********************************************************************************************************
    ' ********************************************* PAYMENT STUFF ********************************************
    '*********************************************************************************************************
    Private Sub DoTender(decTotal As Decimal)
        ' ************************
        ' *** DoTender ***
        '************************
        Dim lvLoyaltyVoucher As LoyaltyAppVoucher = Nothing
        ' With no sale loaded, nothing happens. The sale is first marked with this terminal's name
        ' and saved, so a crash during payment leaves a mark that LoadSale clears the next time
        ' this terminal loads the sale. Every way out of payment below either completes the sale
        ' or clears the mark again.
        If m_sSale IsNot Nothing Then
            ' * Load And set the sale to in tender mode
            ' * We need to do this so that we can load it again if something crashes
            ' * We need to know which ones were in tender but never made it to commit mode.
            m_sSale.fldSaleInTender = Settings.TerminalName
            ' * Save down those tender changes.
            Using objDBCon As New SqlClient.SqlConnection(g_strConnectionString)
                objDBCon.Open()
                m_sSale.Save(objDBCon)
                objDBCon.Close()
            End Using

            ApplicationMessager.OnSaleInPayment(SaleID, decTotal)

            ' Only an exact zero skips the tender screen. Any other amount, including a negative
            ' refund total, goes through frmPopupTender.
            If decTotal = 0 Then
                ' * If there is no result due just skip the payment screen
                ' * Just ask if user really wants to do it.
                Using frmPopup As New frmPopupCompleteSale
                    ' * Prompt user that no payment is due.
                    ' * Optional
                    If frmPopup.ShowDialog(g_objDisplayManager.PrimaryForm) = Windows.Forms.DialogResult.OK Then
                        ' *********************
                        ' * Get the empty payment list. This will later be returned as null
                        ' * Meaning no payments were due or entered
                        ' *********************

                        ' ***************************
                        ' * Prepare an empty payment list.
                        ' ***************************
                        Dim dicPayments As New Dictionary(Of Long, Decimal)
                        ' Every payment type is recorded with 0, so the sale has an entry for each
                        ' type even though nothing was taken.
                        Using objDBCon As New SqlConnection(g_strConnectionString)
                            objDBCon.Open()

                            For Each kvpPayment As KeyValuePair(Of Long, String) In DbPcsPayment.GetPaymentsDictionary(True, objDBCon)
                                dicPayments.Add(kvpPayment.Key, 0D)
                            Next

                            objDBCon.Close()
                        End Using

                        ' save all the payments
                        BusinessLogic.SavePaymentInfo(SaleID, dicPayments)

                        ' Hande the giftcard programs
                        For Each dr As dtSaleLinesRow In m_dtSaleLines
                            ' Only lines tied to a gift card are processed. An active card is
                            ' being topped up and receives the line's GrandTotal, which already
                            ' reflects any discount or price change. An inactive card is being
                            ' bought: a variable card is activated with the line's GrandTotal, and
                            ' a fixed card with its own value.
                            If Not dr.IsMetaGiftCardIDNull Then
                                Dim gcGiftCard As GiftCard = GiftCard.LoadGiftCardID(dr.MetaGiftCardID)
                                If gcGiftCard.Active Then
                                    ' * Add the value to the card, even though the price is not included,
                                    ' * There could have been a discount.
                                    gcGiftCard.AddValueToCard(dr.GrandTotal)

                                    ' * Do we need to reset the expiry?
                                    ' * there is not much point adding the value of course without an expiry.
                                    If Config.GiftCardSetExpiryOnRecharge Then
                                        ' The expiry is today's local date plus the configured
                                        ' offset, not a UTC date.
                                        gcGiftCard.SetExpiry(DateTime.Now.Date + Config.GiftCardExpiryOffset)
                                    End If
                                Else
                                    ' * We are buying a card if we get here.
                                    If gcGiftCard.IsVariable Then
                                        gcGiftCard.Activate(dr.GrandTotal)
                                    Else
                                        gcGiftCard.Activate()
                                    End If
                                    If Config.GiftCardSetExpiryOnActivate Then
                                        gcGiftCard.SetExpiry(DateTime.Now.Date + Config.GiftCardExpiryOffset)
                                    End If
                                End If

                            End If
                        Next

                        ' * mark the sale as finalized
                        Dim lngSalePrevious As Long = SaleID

                        ' The ID is kept in lngSalePrevious because the form's sale is cleared
                        ' before completion. The completion calls, the receipt and the messages
                        ' all use the kept ID.
                        SaleID = -1
                        m_sSale = Nothing
                        BusinessLogic.CompleteSale(lngSalePrevious)
                        BusinessLogic.MarkItemsAsSoldAndReduceStock(lngSalePrevious)
                        ApplicationMessager.OnSaleComplete(lngSalePrevious, 0D, 0D, 0D, 0D)    ' hopefully there are no paymets received, don't pass them if there are any
                        txtTotal.Text = ""

                        If Config.ReceiptMethod = ReceiptMethodEnum.Basic Then
                            If Config.PosPrintReceipt Then
                                BusinessLogic.PrintReceipt(lngSalePrevious, Me)
                            End If
                        Else
                            Using objDialog As New frmPopupReceipt
                                objDialog.SaleID = lngSalePrevious
                                objDialog.Title = "No Change"
                                objDialog.Amount = 0D
                                ' Show Dialog
                                objDialog.ShowDialog(g_objDisplayManager.PrimaryForm)
                            End Using
                        End If

                        g_objDisplayManager.ShowPrimaryForm(New frmSaleSalesScreenMenuBegin() With {.IgnoreIncompleteSales = True})
                    Else
                        ' * Need to take the sale out of the tender mode if the payment is cancelled
                        m_sSale.fldSaleInTender = Nothing
                        Using objDBCon As New SqlClient.SqlConnection(g_strConnectionString)
                            objDBCon.Open()
                            m_sSale.Save(objDBCon)
                            objDBCon.Close()
                        End Using
                        ApplicationMessager.OnSalePaymentCancelled(SaleID)
                    End If
                End Using
            Else
                ' *********************
                ' * Get a list of current payment and make sure it is all up to date.
                ' *********************
                Using objDBCon As New SqlConnection(g_strConnectionString)
                    objDBCon.Open()
                    ' * Preparing Data
                    DbPcsPayment.GetPaymentsDictionary(True, objDBCon)
                    ' * Doing Work on Data
                    objDBCon.Close()
                End Using

                ' *********************
                ' * Run the payment processing element.
                ' *********************

                ' **********************************
                ' * Check if the payment is completed. 
                ' **********************************

                Using frmPopup As New frmPopupTender(decTotal, SaleID)
                    ' Only an OK result counts as paid. Any other result takes the cancel path
                    ' below, which clears the in-tender mark.
                    If frmPopup.ShowDialog(g_objDisplayManager.PrimaryForm) = Windows.Forms.DialogResult.OK Then

                        ' *********************
                        ' * Fetch all the completed payments.
                        ' *********************
                        Dim dicPayments As Dictionary(Of Long, Decimal) = frmPopup.GetPaymentList()

                        ' save all the payments
                        BusinessLogic.SavePaymentInfo(SaleID, dicPayments)

                        ' Handle the giftcard programs
                        For Each dr As dtSaleLinesRow In m_dtSaleLines
                            ' These are the same gift card rules as on the zero-total path: an
                            ' active card is topped up with the line's GrandTotal, and an inactive
                            ' one is activated.
                            If Not dr.IsMetaGiftCardIDNull Then
                                Dim gcGiftCard As GiftCard = GiftCard.LoadGiftCardID(dr.MetaGiftCardID)
                                If gcGiftCard.Active Then
                                    ' * Add the value to the card, even though the price is not included,
                                    ' * There could have been a discount.
                                    gcGiftCard.AddValueToCard(dr.GrandTotal)

                                    ' * Do we need to reset the expiry?
                                    ' * there is not much point adding the value of course without an expiry.
                                    If Config.GiftCardSetExpiryOnRecharge Then
                                        gcGiftCard.SetExpiry(DateTime.Now.Date + Config.GiftCardExpiryOffset)
                                    End If
                                Else
                                    ' * We are buying a card if we get here.
                                    If gcGiftCard.IsVariable Then
                                        gcGiftCard.Activate(dr.GrandTotal)
                                    Else
                                        gcGiftCard.Activate()
                                    End If
                                    If (Config.GiftCardSetExpiryOnActivate) Then
                                        gcGiftCard.SetExpiry(DateTime.Now.Date + Config.GiftCardExpiryOffset)
                                    End If
                                End If

                            End If
                        Next

                        ' * Offer the customer to go and get some loyalty app.
                        ' * Check for App Details
                        If frmPopup.TotalNonLoyalty > 0 AndAlso Not String.IsNullOrEmpty(Config.LoyaltyAppUser) AndAlso Not String.IsNullOrEmpty(Config.LoyaltyAppPass) AndAlso Not String.IsNullOrEmpty(Config.LoyaltyAppPin) Then
                            If Config.ForceLoyaltyApp Then
                                Using frmPopup1 As New frmPopupLoyaltyAppEarn()
                                    frmPopup1.Amount = frmPopup.TotalNonLoyalty
                                    If frmPopup1.ShowDialog(g_objDisplayManager.PrimaryForm) = Windows.Forms.DialogResult.OK Then
                                        lvLoyaltyVoucher = frmPopup1.Voucher
                                    End If
                                End Using
                            Else
                                Using frmPopup2 As New frmPopupAskPerformLoyaltyApp()
                                    If frmPopup2.ShowDialog(g_objDisplayManager.PrimaryForm) = Windows.Forms.DialogResult.OK Then
                                        Using frmPopup1 As New frmPopupLoyaltyAppEarn()
                                            frmPopup1.Amount = frmPopup.TotalNonLoyalty
                                            If frmPopup1.ShowDialog(g_objDisplayManager.PrimaryForm) = Windows.Forms.DialogResult.OK Then
                                                lvLoyaltyVoucher = frmPopup1.Voucher
                                            End If
                                        End Using
                                    End If
                                End Using
                            End If
                        End If

                        ' * mark the sale as finalized
                        Dim lngSalePrevious As Long = SaleID

                        SaleID = -1
                        m_sSale = Nothing
                        BusinessLogic.CompleteSale(lngSalePrevious)
                        BusinessLogic.MarkItemsAsSoldAndReduceStock(lngSalePrevious)
                        ApplicationMessager.OnSaleComplete(lngSalePrevious, frmPopup.Total, frmPopup.Paid, frmPopup.CashOut, frmPopup.Change)
                        txtTotal.Text = ""

                        If Config.ReceiptMethod = ReceiptMethodEnum.Basic Then
                            If Config.PosPrintReceipt Then
                                ' Any voucher earned above is printed with the receipt.
                                BusinessLogic.PrintReceipt(lngSalePrevious, Me, False, lvLoyaltyVoucher)
                            End If
                            ' Change takes precedence: a negative CashIn is shown as a cash refund
                            ' only when there is no change.
                            If frmPopup.Change > 0 Then
                                ' * We only do this with the printer mode, as the
                                ' * other mode is also showing the change on the receipt.
                                ' * Use the cash in to find out how much to kick out,
                                ' * The change is what the customer took from the sale (taking into account coins)
                                ' * Cash in had the intergers.
                                Using frmCash As New frmPopupCashDisplay("Change", frmPopup.Change)
                                    frmCash.ShowDialog(g_objDisplayManager.PrimaryForm)
                                End Using
                            ElseIf frmPopup.CashIn < 0 Then
                                ' CashIn is negative here and is passed on unchanged.
                                Using frmCash As New frmPopupCashDisplay("Cash Refund", frmPopup.CashIn)
                                    frmCash.ShowDialog(g_objDisplayManager.PrimaryForm)
                                End Using
                            End If
                        Else
                            ' Without a receipt printer, the receipt dialog itself shows the
                            ' change, the cash refund or "No Change", so no separate cash display
                            ' is opened.
                            Using objDialog As New frmPopupReceipt
                                txtTotal.Text = ""
                                objDialog.SaleID = lngSalePrevious
                                objDialog.LoyaltyVoucher = lvLoyaltyVoucher
                                If frmPopup.Change > 0 Then
                                    objDialog.Title = "Change"
                                    objDialog.Amount = frmPopup.Change
                                ElseIf frmPopup.CashIn < 0 Then
                                    objDialog.Title = "Cash Refund"
                                    objDialog.Amount = frmPopup.CashIn
                                Else
                                    objDialog.Title = "No Change"
                                    objDialog.Amount = 0D
                                End If

                                ' Show Dialog
                                objDialog.ShowDialog(g_objDisplayManager.PrimaryForm)
                            End Using
                        End If

                        g_objDisplayManager.ShowPrimaryForm(New frmSaleSalesScreenMenuBegin() With {.IgnoreIncompleteSales = True})
                    Else
                        ' * Need to take the sale out of the tender mode if the payment is cancelled
                        m_sSale.fldSaleInTender = Nothing
                        Using objDBCon As New SqlClient.SqlConnection(g_strConnectionString)
                            objDBCon.Open()
                            m_sSale.Save(objDBCon)
                            objDBCon.Close()
                        End Using
                        ApplicationMessager.OnSalePaymentCancelled(SaleID)
                    End If
                End Using
            End If
        End If
    End Sub

    '*********************************************************************************************************
    ' ********************************************* SALE DISPLAY *********************************************
    '*********************************************************************************************************
    Private Sub sdmSale_SelectedRowChanged(sender As Object, e As SaleDisplayMultipart.SelectedRowChangedEventArgs) Handles sdmSale.SelectedRowChanged
        ' * When the selected row is changed
        ' * Close the quantity popup to be safe for it.
        ' * Clear the lock and reset the lock time
        m_dtLastActivityUTC = DateTime.UtcNow

        ' Selecting a row with a kit ID, either a kit head or one of its items, opens the kit
        ' options page for that line; any other row returns to the products page. Clearing the
        ' selection leaves the page as it is.
        If e.SelectedRow IsNot Nothing Then

            If e.SelectedRow.IsPosKitIDNull Then
                mppKitOptions.Enabled = False
                mpcPager.SelectedPage = mppProducts
                kisKitEdit.SaleLine = Nothing
            Else
                mppKitOptions.Enabled = True
                mpcPager.SelectedPage = mppKitOptions
                kisKitEdit.SaleLine = e.SelectedRow

            End If
        End If
    End Sub

    Private Sub kisKitEdit_ProductClicked(sender As Object, e As KitItemSelector.ProductClickedEventArgs) Handles kisKitEdit.ProductClicked
        ' * Clear the lock and reset the lock time
        m_dtLastActivityUTC = DateTime.UtcNow

        ' ChangeKitProduct writes both the line and the stored sale line. The total and buttons
        ' are then refreshed here.
        ChangeKitProduct(e.SaleLine, e.Product, e.KitItem)
        ' * These steps will be done by 
        ' * UpdateSaleLineField, But do it manually to be safe.
        UpdateSaleTotal()
        UpdateFormState()
    End Sub

    ''' <summary>
    ''' Applies a scanned markdown to the selected row. The amount is added, so a negative value
    ''' lowers the price. The original price fields are left unchanged so that UpdateSaleTotal can
    ''' report the markdown.
    ''' </summary>
    Private Sub AddMarkDown(decAmount As Decimal, blnIsPercentage As Boolean)
        ' * Get the selected row.
        Dim drSaleRowSelected As dtSaleLinesRow
        drSaleRowSelected = sdmSale.SelectedRow


        ' With no selected row, the markdown is dropped. With ForceSingleMarkdown, a row whose
        ' price already differs from its original is also left alone.
        If drSaleRowSelected IsNot Nothing Then
            ' * If there has already been a markdown, then don't do anything.
            ' * Also need to readjust the exgst prices etc.
            If drSaleRowSelected.OrigPricePerItem <> drSaleRowSelected.PricePerItem AndAlso Config.ForceSingleMarkdown Then
                ' * Do not allow for more than one markdown at a time.
                Exit Sub
            End If

            Using objDBCon As New SqlConnection(g_strConnectionString)
                objDBCon.Open()

                Dim pProuct As DbPcsProduct = DbPcsProduct.LoadByEANBarcodeActive(drSaleRowSelected.Barcode, objDBCon)

                ' If the row's barcode is not an active product, the markdown is dropped and
                ' nothing is saved.
                If pProuct IsNot Nothing Then
                    Dim blnTaxable As Boolean = pProuct.fldProductTax.Value

                    ' A percentage gives price + price × amount / 100, floored at 0. Example:
                    ' 10.00 at -20 gives 8.00, and 10.00 at -150 gives 0.
                    If blnIsPercentage Then
                        ' * If Markdown is on a percentage basis, then change that basis.
                        SaleDisplayUpdateLine(drSaleRowSelected.Index,
                                              drSaleRowSelected.Barcode,
                                              drSaleRowSelected.Description,
                                              drSaleRowSelected.WeightBased,
                                              blnTaxable,
                                              drSaleRowSelected.Quantity,
                                              drSaleRowSelected.Weight,
                                              Math.Max(drSaleRowSelected.PricePerItem + (drSaleRowSelected.PricePerItem * decAmount) / 100, 0D),
                                              Math.Max(IIf(blnTaxable, ((drSaleRowSelected.PricePerItem + (drSaleRowSelected.PricePerItem * decAmount) / 100)) * Config.TaxRate, 0D), 0),
                                              drSaleRowSelected.OrigPricePerItem,
                                              drSaleRowSelected.OrigTaxPerItem,
                                              drSaleRowSelected.PricePerUnitIncTax,
                                              drSaleRowSelected.ManualWeight,
                                              drSaleRowSelected.ManualPrice,
                                              drSaleRowSelected.IsWeightCalculated,
                                              If(drSaleRowSelected.IsMetaGiftCardIDNull, Nothing, CType(drSaleRowSelected.MetaGiftCardID, Integer?)))
                    Else
                        Dim decBasePrice As Decimal = drSaleRowSelected.PricePerItem

                        If blnTaxable Then
                            decBasePrice += decAmount / (1 + Config.TaxRate)
                        Else
                            decBasePrice += decAmount
                        End If
                        ' Fixed amounts are also floored at 0, so a markdown larger than the price
                        ' makes the line free rather than negative.
                        decBasePrice = Math.Max(decBasePrice, 0D)

                        SaleDisplayUpdateLine(drSaleRowSelected.Index,
                                              drSaleRowSelected.Barcode,
                                              drSaleRowSelected.Description,
                                              drSaleRowSelected.WeightBased,
                                              blnTaxable,
                                              drSaleRowSelected.Quantity,
                                              IIf(drSaleRowSelected.WeightBased Or Config.AllowWeightOnQuantityItems, drSaleRowSelected.Weight, 0D),
                                              decBasePrice,
                                              IIf(blnTaxable, decBasePrice * Config.TaxRate, 0D),
                                              drSaleRowSelected.OrigPricePerItem,
                                              drSaleRowSelected.OrigTaxPerItem,
                                              drSaleRowSelected.PricePerUnitIncTax,
                                              drSaleRowSelected.ManualWeight,
                                              drSaleRowSelected.ManualPrice,
                                              drSaleRowSelected.IsWeightCalculated,
                                              If(drSaleRowSelected.IsMetaGiftCardIDNull, Nothing, CType(drSaleRowSelected.MetaGiftCardID, Integer?)))


                    End If

                    Dim dbSaleLine As DbPcsSaleProduct = DbPcsSaleProduct.LoadByID(drSaleRowSelected.SaleID, drSaleRowSelected.Index, objDBCon)
                    If dbSaleLine IsNot Nothing Then
                        dbSaleLine.fldSaleProductPrice = drSaleRowSelected.PriceTotal
                        dbSaleLine.fldSaleProductTax = drSaleRowSelected.TaxTotal
                        dbSaleLine.Save(objDBCon)
                    End If

                    ApplicationMessager.OnSaleItemUpdated(drSaleRowSelected.SaleID,
                                                          drSaleRowSelected.Index,
                                                          drSaleRowSelected.Index,
                                                          drSaleRowSelected.Barcode,
                                                          drSaleRowSelected.Description,
                                                          drSaleRowSelected.WeightBased,
                                                          drSaleRowSelected.Taxable,
                                                          drSaleRowSelected.Quantity,
                                                          drSaleRowSelected.Weight,
                                                          drSaleRowSelected.PricePerUnitIncTax,
                                                          drSaleRowSelected.TaxPerItem,
                                                          drSaleRowSelected.PriceTotal,
                                                          drSaleRowSelected.TaxTotal,
                                                          drSaleRowSelected.GrandTotal,
                                                          drSaleRowSelected.ManualWeight,
                                                          drSaleRowSelected.ManualPrice,
                                                          drSaleRowSelected.IsWeightCalculated,
                                                          If(drSaleRowSelected.IsNotesNull, String.Empty, drSaleRowSelected.Notes),
                                                          True,
                                                          If(drSaleRowSelected.IsParentIndexNull, CType(Nothing, Integer?), drSaleRowSelected.ParentIndex),
                                                          False)

                    ' The total is only refreshed when the product was found.
                    UpdateSaleTotal()
                End If

                objDBCon.Close()
            End Using
        End If
    End Sub

    '*********************************************************************************************************
    ' **************************************** TOTALS, PRICING & QUANTITY *************************************
    '*********************************************************************************************************
    Private Function UpdateSaleTotal() As Decimal
        ' *** UpdateSaleTotal ***
        ' * record the total
        ' * This just calculates the total based on the grid
        ' **************

        ' *********** Update The Total *************
        Dim decTotalIncTax As Decimal
        Dim decTotalIncTaxDiscountable As Decimal
        Dim decTotalTax As Decimal
        Dim decTotalTaxFromTaxDiscountable As Decimal
        Dim decTotalDiscount As Decimal
        Dim decTotalMarkDown As Decimal
        Dim lngQuantity As Integer
        ' One Pricing object is reused for every line. UpdateProductDetails loads each line's
        ' quantity, weight and flags before its price is set.
        Dim pGrand As New Pricing(Config.TaxRate)

        ' Totals are only worked out when SaleID is above 0. m_sSale must then be loaded, because
        ' its discount fields are read and it is saved below. With no sale, the total box is
        ' cleared and 0 is returned.
        If SaleID > 0 Then
            For Each drSaleLine As dtSaleLinesRow In m_dtSaleLines.Rows
                pGrand.UpdateProductDetails(drSaleLine.Quantity, drSaleLine.Weight, drSaleLine.WeightBased, drSaleLine.Taxable)
                ' * Switch to showing the discounted price 
                pGrand.PricePerItemExTax = drSaleLine.PricePerItem
                ' Every line counts toward the total and the tax. Only lines that also enter the
                ' discountable sums get the sale discount. With NoDiscountOnMarkdowns, a line
                ' whose price differs from its original is left out. With NoDiscountOnKits, kit
                ' rows and their children are left out.
                If Config.NoDiscountOnMarkdowns AndAlso drSaleLine.PricePerItem <> drSaleLine.OrigPricePerItem Then
                    decTotalIncTax += pGrand.PricePerLineIncTax
                    decTotalTax += pGrand.TaxPerLine
                ElseIf Config.NoDiscountOnKits AndAlso (Not drSaleLine.IsPosKitIDNull OrElse Not drSaleLine.IsParentIndexNull) Then
                    decTotalIncTax += pGrand.PricePerLineIncTax
                    decTotalTax += pGrand.TaxPerLine
                Else
                    decTotalIncTax += pGrand.PricePerLineIncTax
                    decTotalIncTaxDiscountable += pGrand.PricePerLineIncTax
                    decTotalTax += pGrand.TaxPerLine
                    decTotalTaxFromTaxDiscountable += pGrand.TaxPerLine
                End If

                ' * remove this products grand total
                ' * then compare it to the price before any discounts and add the total difference
                Dim decLineGrandTotal As Decimal = pGrand.PricePerLineIncTax

                ' The same line is priced again at its original price, and the difference from its
                ' current line total is its markdown. A line with no markdown adds 0, and a line
                ' with a raised price adds a negative amount.
                pGrand.PricePerItemExTax = drSaleLine.OrigPricePerItem
                decTotalMarkDown += (pGrand.PricePerLineIncTax - decLineGrandTotal)

                lngQuantity += drSaleLine.Quantity

            Next

            'Recalculates discount for the Sale by using current discount settings
            If m_sSale.fldDiscountTypeID.HasValue Then
                ' A Lookup returns an empty sequence for a missing key. A discount type that was
                ' not loaded as active therefore gives Nothing here, and no discount is applied.
                Dim drdt As DbPcsDiscountType = m_lDiscountType(m_sSale.fldDiscountTypeID.Value).FirstOrDefault
                If drdt IsNot Nothing Then
                    ' The button turns red for any non-zero percentage, showing that a sale
                    ' discount is in force.
                    If CBool(drdt.fldDiscountTypePercentage) Then
                        butSaleDiscount.UseVisualStyleBackColor = False
                        butSaleDiscount.BackColor = Color.Red
                    Else
                        butSaleDiscount.BackColor = Color.FromKnownColor(KnownColor.Control)
                        butSaleDiscount.UseVisualStyleBackColor = True
                    End If

                    ' The percentage is used as a plain multiplier, so 0.1 takes 10% off. The tax
                    ' share comes off the tax total first. decTotalDiscount is then overwritten
                    ' with the inc-tax amount, which is the figure stored on the sale. Example:
                    ' discountable lines of 55.00 including 5.00 tax, at 0.1, reduce the tax by
                    ' 0.50 and the total by 5.50.
                    decTotalDiscount = decTotalTaxFromTaxDiscountable * drdt.fldDiscountTypePercentage
                    decTotalTax -= decTotalDiscount
                    decTotalDiscount = decTotalIncTaxDiscountable * drdt.fldDiscountTypePercentage
                    decTotalIncTax -= decTotalDiscount
                Else
                    butSaleDiscount.BackColor = Color.FromKnownColor(KnownColor.Control)
                    butSaleDiscount.UseVisualStyleBackColor = True
                End If

            Else
                butSaleDiscount.BackColor = Color.FromKnownColor(KnownColor.Control)
                butSaleDiscount.UseVisualStyleBackColor = True
            End If

            ' * Update the Sale Object
            m_sSale.fldSaleGrandTotalEx = decTotalIncTax
            m_sSale.fldSaleTaxTotal = decTotalTax

            m_sSale.fldSaleDiscount = decTotalDiscount
            m_sSale.fldSaleMarkDown = decTotalMarkDown

            ' The sale row is saved on every recalculation, so the stored totals follow each line
            ' change. The Tender button reads the total back from this saved row.
            Using conSale As New SqlConnection(g_strConnectionString)
                conSale.Open()
                m_sSale.Save(conSale)
                conSale.Close()
            End Using

            ' * Set the text box with the grand total
            txtTotal.Text = decTotalIncTax.ToString("C2")

            ' * trigger the total amount to be updated to payment statusbar
            UpdateSaleTotal = decTotalIncTax
        Else
            ' * Set the text box with the grand total
            txtTotal.Text = ""
            UpdateSaleTotal = 0
        End If
    End Function

    '*********************************************************************************************************
    ' ************************************ BUTTONS, LIGHTS & CONTROLLER *******************************************
    '*********************************************************************************************************
    Private Sub butProductSearch_Click(sender As System.Object, e As System.EventArgs) Handles butProductSearch.Click
        Using frmSearch As New frmPopupProductSearch
            If frmSearch.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' * Handle a selected product if the browse returned a selected product
                If frmSearch.SelectedProduct IsNot Nothing Then
                    ProductBarcodeEntered(frmSearch.SelectedProduct)
                Else
                    ' * Dont try and call this as the product was probably not on file
                    ' * OR There is an error in the backend that has not been identified in testing
                    ' * Product not found
                    ApplicationMessager.OnSaleScanProductNotOnFile()
                End If
            End If
        End Using
    End Sub


    ''' <summary>
    ''' Needs an open sale, since m_sSale is read when the dialog returns OK. On OK, the sale is
    ''' suspended with the entered comment and the begin screen replaces this one. On cancel,
    ''' nothing changes.
    ''' </summary>
    Private Sub butSuspendResume_Click(sender As System.Object, e As System.EventArgs) Handles butSuspendResume.Click
        Try
            m_dtLastActivityUTC = DateTime.UtcNow
            m_blnTimeoutDisabled = True
            UsesScanner = False

            Using objDialog As New frmPopupSuspendSale
                If objDialog.ShowDialog(g_objDisplayManager.PrimaryForm) = Windows.Forms.DialogResult.OK Then
                    BusinessLogic.SuspendSale(m_sSale.fldSaleID, objDialog.Comment)
                    ApplicationMessager.OnSaleSuspend(m_sSale.fldSaleID)
                    m_sSale = Nothing
                    g_objDisplayManager.ShowPrimaryForm(New frmSaleSalesScreenMenuBegin() With {.IgnoreIncompleteSales = True})
                End If
            End Using

        Catch ex As Exception
            HandleError(ex)

        Finally
            ' * Clear the lock and reset the lock time
            m_dtLastActivityUTC = DateTime.UtcNow
            m_blnTimeoutDisabled = False
            UsesScanner = True
        End Try
    End Sub


    ''' <summary>
    ''' Needs an open sale. The dialog starts from the sale's current reason and type. On OK, they
    ''' are saved and UpdateSaleTotal recomputes and saves the totals with the new discount.
    ''' </summary>
    Private Sub butSaleDiscount_Click(sender As Object, e As EventArgs) Handles butSaleDiscount.Click
        Using objDialog As New frmPopupDiscount
            objDialog.DiscountReasonID = m_sSale.fldDiscountResonID
            objDialog.DiscountTypeID = m_sSale.fldDiscountTypeID

            If objDialog.ShowDialog(g_objDisplayManager.PrimaryForm) = Windows.Forms.DialogResult.OK Then
                m_sSale.fldDiscountResonID = objDialog.DiscountReasonID
                m_sSale.fldDiscountTypeID = objDialog.DiscountTypeID

                Using conSale As New SqlConnection(g_strConnectionString)
                    conSale.Open()
                    m_sSale.Save(conSale)
                    conSale.Close()
                End Using

                UpdateSaleTotal()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Autokits the sale, recomputes and saves the total, then tenders the total read back from the
    ''' database. The idle timeout stays off until this finishes, including while the payment
    ''' dialogs are open.
    ''' </summary>
    Private Sub butTender_Click(sender As Object, e As EventArgs) Handles butTender.Click
        ' * Tender button clicked
        ' * Clear the lock and reset the lock time
        m_dtLastActivityUTC = DateTime.UtcNow
        m_blnTimeoutDisabled = True

        Try
            UsesScanner = False

            ' * Kit Auto if turned on first.
            If Config.EnableAutoKitting Then
                PosKits.LoadKits()
                Dim lstKitsMatched As List(Of KitSearchMatch) = PosKits.GetMatches(Me.m_dtSaleLines)
                If lstKitsMatched.Count > 0 Then
                    For Each ksmKit As KitSearchMatch In lstKitsMatched
                        ApplyAutoKit(ksmKit)
                    Next
                    ' Autokit rows are appended at the end. Renumbering puts each kit and its
                    ' items in one run.
                    ConsolidateSaleIndexes()
                End If
            End If

            ' *********** Retrieve The Die Amount *************
            ' * Tender
            ' *** Sale Summary Totals ***
            ' * Total amount for the details below.
            ' ***************************
            ' * The value to be tendered in this sale.
            Dim decTotal As Decimal = UpdateSaleTotal()
            Using objDBCon As New SqlConnection(g_strConnectionString)
                objDBCon.Open()
                ' The saved figure replaces the computed one. UpdateSaleTotal must run first so
                ' that the stored total is current.
                decTotal = DbPcsSale.GetSaleTotal(SaleID, objDBCon)
                objDBCon.Close()
            End Using


            ' * Give an error message if the Sale total is a negative amount and Refund sales aren not allowed
            If decTotal < 0 AndAlso Not PermissionSet.GetPermission(g_objDisplayManager.PrimaryForm, PermissionEnum.AllowNegativeSales, g_psOperatorPermissions) Then
                ' * Dont throw application errors.
                ' * Reason: These are foreseeable errors
                ' * Give a message back to the user
                ' * Return the form to the previous state
                MsgBox("Only supervisors can perform refund sales.", MsgBoxStyle.Exclamation, "Negative Sale")
                ' A negative total without the AllowNegativeSales permission stops here. Return
                ' still runs Finally, which restores the scanner and the timeout.
                UsesScanner = True
                Return
            End If

            ' * Requesting Payment
            DoTender(decTotal)

        Catch ex As Exception
            HandleError(ex)

        Finally
            UsesScanner = True
            ' * Clear the lock and reset the lock time
            m_dtLastActivityUTC = DateTime.UtcNow
            m_blnTimeoutDisabled = False
        End Try

    End Sub


    Private Sub butCancelSale_Click(sender As System.Object, e As System.EventArgs) Handles butCancelSale.Click

        ' * Cancel Sale Button Clicked.
        Try
            m_dtLastActivityUTC = DateTime.UtcNow
            UsesScanner = False

            ' * Cancel the current sale.
            ' The sale is cancelled only after Yes.
            If MsgBox("Are you sure you want to cancel this sale?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Cancel Sale") = vbYes Then
                AbortSale()
                g_objDisplayManager.ShowPrimaryForm(New frmSaleSalesScreenMenuBegin() With {.IgnoreIncompleteSales = True})

            End If


        Catch ex As Exception
            HandleError(ex)

        Finally
            ' * Set The Display back to The scanner
            UsesScanner = True
            m_dtLastActivityUTC = DateTime.UtcNow
        End Try
    End Sub

    ''' <summary>
    ''' A root row is removed along with all its children. A kit item is removed by first breaking
    ''' its kit into standalone products at their own prices and then removing just that item. If
    ''' any product in the kit cannot be found, nothing is removed.
    ''' </summary>
    Private Sub butDelete_Click(sender As Object, e As EventArgs) Handles butDelete.Click
        ' * It is expected behaviour that the cursor focus after the change quantity should remain on the row where
        ' * qauntity change is made. A normal user will then continue scanning products into the Sale.

        Try
            m_dtLastActivityUTC = DateTime.UtcNow
            UsesScanner = False

            Dim posSelectedRow As dtSaleLinesRow = sdmSale.SelectedRow

            If posSelectedRow IsNot Nothing Then
                If posSelectedRow.IsParentIndexNull Then
                    RemoveRow(posSelectedRow)
                Else
                    ' The item is only removed if breaking up the kit succeeded.
                    If DeconstructKit(sdmSale.SelectedRootRow) Then
                        RemoveRow(posSelectedRow)
                    End If
                End If

            End If
            UpdateSaleTotal()
            UpdateFormState()

        Catch ex As Exception
            HandleError(ex)
        Finally
            UsesScanner = True
        End Try

    End Sub

    ''' <summary>
    ''' The entered value replaces the weight on weight-based lines and the quantity on all others.
    ''' </summary>
    Private Sub butQuantity_Click(sender As Object, e As EventArgs) Handles butQuantity.Click
        ' * It is expected behaviour that the cursor focus after the change quantity should remain on the row where
        ' * qauntity change is made. A normal user will then continue scanning products into the Sale.
        ' * Save the state
        ' * Disable the form
        ' * Show the quantity entry window.

        Try
            m_dtLastActivityUTC = DateTime.UtcNow
            m_blnTimeoutDisabled = True

            UsesScanner = False

            Dim drSelectedRow As dtSaleLinesRow = sdmSale.SelectedRow
            If drSelectedRow IsNot Nothing Then
                Using objDialog As New frmPopupWeightAmount("Enter new " & IIf(drSelectedRow.WeightBased, "weight", "quantity") & ":")
                    If objDialog.ShowDialog(g_objDisplayManager.PrimaryForm) = Windows.Forms.DialogResult.OK Then
                        ChangeSaleLineAmount(drSelectedRow, objDialog.Value)

                        ' * Update the total.
                        UpdateSaleTotal()
                        UpdateFormState()
                    End If
                End Using
            End If

        Catch ex As Exception
            HandleError(ex)
        Finally
            ' * Reallow the form access
            UsesScanner = True
            ' * Clear the lock and reset the lock time
            m_dtLastActivityUTC = DateTime.UtcNow
            m_blnTimeoutDisabled = False
        End Try

    End Sub

    Private Sub butCashDrawer_Click(sender As Object, e As EventArgs) Handles butCashDrawer.Click
        ' * Kick the Cash Drawer
        m_dtLastActivityUTC = DateTime.UtcNow

        ' The permission is checked on every press, even though the button's enabled state was set
        ' from the operator's permissions at load. Kicking is retried until the drawer opens or
        ' staff answer No.
        If PermissionSet.GetPermission(g_objDisplayManager.PrimaryForm, PermissionEnum.AllowCashDrawer, g_psOperatorPermissions) Then

            Dim blnResult As Boolean = PosHardware.KickCashDrawer()
            While blnResult = False
                ' * Kick cash drawer failed.
                If MessageBox.Show(g_objDisplayManager.PrimaryForm, "Cash drawer failed to open. Try again?", "Cash Drawer", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.Yes Then
                    Exit While
                End If
                blnResult = PosHardware.KickCashDrawer()
            End While
        End If
    End Sub

    ''' <summary>
    ''' Refunding negates quantity and weight, so refunding a row that is already negative turns it
    ''' back into a sale. Prices stay the same, and the totals change sign through the quantity.
    ''' </summary>
    Private Sub butRefund_Click(sender As Object, e As EventArgs) Handles butRefund.Click
        ' * This functionality has been introduced for Supervosor functions.
        ' * It is Not expected that a normal user should be able to achive this task.

        ' * Refund button clicked
        Try
            m_dtLastActivityUTC = DateTime.UtcNow
            m_blnTimeoutDisabled = True
            UsesScanner = False

            Dim posSelectedRow As dtSaleLinesRow = sdmSale.SelectedRow

            If posSelectedRow IsNot Nothing Then

                ' *********************
                ' * Check if refund reason is a setting
                ' *********************
                If Config.RefundAskForReason AndAlso posSelectedRow.Quantity >= 0 Then

                    Using objDialog As New frmPopupRefund

                        ' *********************
                        ' * See if there is a previous refund
                        ' * Pre-populate it if that is the case.
                        ' *********************
                        Dim objPreviousRefund As DbPcsSaleProductRefund
                        Using objDBCon As New SqlConnection(g_strConnectionString)
                            objDBCon.Open()
                            ' Reasons are keyed by sale and line index, so an earlier reason for
                            ' this line is shown for editing.
                            objPreviousRefund = DbPcsSaleProductRefund.LoadBySaleIDProductID(posSelectedRow.SaleID, posSelectedRow.Index, objDBCon)
                            objDBCon.Close()
                        End Using

                        If objPreviousRefund IsNot Nothing Then
                            objDialog.Reason = objPreviousRefund.RefundReason
                        End If

                        ' Cancelling the reason dialog leaves the line unchanged.
                        If objDialog.ShowDialog(g_objDisplayManager.PrimaryForm) = Windows.Forms.DialogResult.OK Then
                            ' *********************
                            ' * Get the result and save it in the refund table.
                            ' *********************
                            If objPreviousRefund IsNot Nothing Then
                                objPreviousRefund.RefundReason = objDialog.Reason
                            Else
                                objPreviousRefund = New DbPcsSaleProductRefund
                                objPreviousRefund.SaleID = posSelectedRow.SaleID
                                objPreviousRefund.SaleProductID = posSelectedRow.Index
                                objPreviousRefund.RefundReason = objDialog.Reason
                            End If
                            Using objDBCon As New SqlConnection(g_strConnectionString)
                                objDBCon.Open()
                                objPreviousRefund.Save(objDBCon)
                                objDBCon.Close()
                            End Using

                            ' *********************
                            ' * Perform the Refund Action.
                            ' *********************
                            ' * Update a line in the Pos Display.
                            ' * Save the sale line in the sale reference
                            ' * Create a new Sale Product reference
                            ' * add quantity.
                            SaleDisplayUpdateLine(posSelectedRow.Index,
                                                      posSelectedRow.Barcode,
                                                      posSelectedRow.Description,
                                                      posSelectedRow.WeightBased,
                                                      posSelectedRow.Taxable,
                                                      -posSelectedRow.Quantity,
                                                      IIf(posSelectedRow.WeightBased Or Config.AllowWeightOnQuantityItems, -posSelectedRow.Weight, 0D),
                                                      posSelectedRow.PricePerItem,
                                                      posSelectedRow.TaxPerItem,
                                                      posSelectedRow.OrigPricePerItem,
                                                      posSelectedRow.OrigTaxPerItem,
                                                      posSelectedRow.PricePerUnitIncTax,
                                                      posSelectedRow.ManualWeight,
                                                      posSelectedRow.ManualPrice,
                                                      posSelectedRow.IsWeightCalculated,
                                                      If(posSelectedRow.IsMetaGiftCardIDNull, Nothing, CType(posSelectedRow.MetaGiftCardID, Integer?)))


                            Dim dbSaleLine As DbPcsSaleProduct
                            Using objDBCon As New SqlConnection(g_strConnectionString)
                                objDBCon.Open()
                                dbSaleLine = DbPcsSaleProduct.LoadByID(posSelectedRow.SaleID, posSelectedRow.Index, objDBCon)
                                If dbSaleLine IsNot Nothing Then
                                    dbSaleLine.fldSaleProductQuantity = posSelectedRow.Quantity
                                    dbSaleLine.fldSaleProductWeight = posSelectedRow.Weight
                                    dbSaleLine.fldSaleProductTax = posSelectedRow.TaxTotal
                                    dbSaleLine.IsWeightCalculated = posSelectedRow.IsWeightCalculated
                                    dbSaleLine.Save(objDBCon)
                                End If

                                objDBCon.Close()
                            End Using


                            ApplicationMessager.OnSaleItemUpdated(posSelectedRow.SaleID,
                                                                  posSelectedRow.Index,
                                                                  posSelectedRow.Index,
                                                                  posSelectedRow.Barcode,
                                                                  posSelectedRow.Description,
                                                                  posSelectedRow.WeightBased,
                                                                  posSelectedRow.Taxable,
                                                                  posSelectedRow.Quantity,
                                                                  posSelectedRow.Weight,
                                                                  posSelectedRow.PricePerUnitIncTax,
                                                                  posSelectedRow.TaxPerItem,
                                                                  posSelectedRow.PriceTotal,
                                                                  posSelectedRow.TaxTotal,
                                                                  posSelectedRow.GrandTotal,
                                                                  posSelectedRow.ManualWeight,
                                                                  posSelectedRow.ManualPrice,
                                                                  posSelectedRow.IsWeightCalculated,
                                                                  If(posSelectedRow.IsNotesNull, String.Empty, posSelectedRow.Notes),
                                                                  False,
                                                                  If(posSelectedRow.IsParentIndexNull, CType(Nothing, Integer?), posSelectedRow.ParentIndex),
                                                                  False)

                        End If
                    End Using

                Else
                    ' * Dont refund with a reason.
                    ' **********************************
                    ' * Perform the Refund Action.
                    ' * This was the code that was run when the refund button was pressed and the app behaved as a normal pos.
                    ' **********************************
                    ' * Update a line in the Pos Display.
                    ' * Save the sale line in the sale reference
                    ' * Create a new Sale Product reference
                    ' * add quantity.
                    SaleDisplayUpdateLine(posSelectedRow.Index,
                                              posSelectedRow.Barcode,
                                              posSelectedRow.Description,
                                              posSelectedRow.WeightBased,
                                              posSelectedRow.Taxable,
                                              -posSelectedRow.Quantity,
                                              IIf(posSelectedRow.WeightBased Or Config.AllowWeightOnQuantityItems, -posSelectedRow.Weight, 0D),
                                              posSelectedRow.PricePerItem,
                                              posSelectedRow.TaxPerItem,
                                              posSelectedRow.OrigPricePerItem,
                                              posSelectedRow.OrigTaxPerItem,
                                              posSelectedRow.PricePerUnitIncTax,
                                              posSelectedRow.ManualWeight,
                                              posSelectedRow.ManualPrice,
                                              posSelectedRow.IsWeightCalculated,
                                              If(posSelectedRow.IsMetaGiftCardIDNull, Nothing, CType(posSelectedRow.MetaGiftCardID, Integer?)))

                    Dim dbSaleLine As DbPcsSaleProduct
                    Using objDBCon As New SqlConnection(g_strConnectionString)
                        objDBCon.Open()
                        dbSaleLine = DbPcsSaleProduct.LoadByID(posSelectedRow.SaleID, posSelectedRow.Index, objDBCon)
                        If dbSaleLine IsNot Nothing Then
                            dbSaleLine.fldSaleProductQuantity = posSelectedRow.Quantity
                            dbSaleLine.fldSaleProductWeight = posSelectedRow.Weight
                            dbSaleLine.fldSaleProductTax = posSelectedRow.TaxTotal
                            dbSaleLine.Save(objDBCon)
                        End If

                        objDBCon.Close()
                    End Using

                    ApplicationMessager.OnSaleItemUpdated(posSelectedRow.SaleID,
                                                                  posSelectedRow.Index,
                                                                  posSelectedRow.Index,
                                                                  posSelectedRow.Barcode,
                                                                  posSelectedRow.Description,
                                                                  posSelectedRow.WeightBased,
                                                                  posSelectedRow.Taxable,
                                                                  posSelectedRow.Quantity,
                                                                  posSelectedRow.Weight,
                                                                  posSelectedRow.PricePerUnitIncTax,
                                                                  posSelectedRow.TaxPerItem,
                                                                  posSelectedRow.PriceTotal,
                                                                  posSelectedRow.TaxTotal,
                                                                  posSelectedRow.GrandTotal,
                                                                  posSelectedRow.ManualWeight,
                                                                  posSelectedRow.ManualPrice,
                                                                  posSelectedRow.IsWeightCalculated,
                                                                  If(posSelectedRow.IsNotesNull, String.Empty, posSelectedRow.Notes),
                                                                  False,
                                                                  If(posSelectedRow.IsParentIndexNull, CType(Nothing, Integer?), posSelectedRow.ParentIndex),
                                                                  False)

                End If
                UpdateSaleTotal()
                UpdateFormState()

            End If
        Catch ex As Exception
            HandleError(ex)
        Finally
            UsesScanner = True
            m_dtLastActivityUTC = DateTime.UtcNow
            m_blnTimeoutDisabled = False
        End Try
    End Sub
    ''' <summary>
    ''' Only rows with a positive quantity can be repriced. The value entered is the new inc-tax
    ''' line total, and the per-item price and tax are read back from Pricing.
    ''' </summary>
    Private Sub butPriceChange_Click(sender As Object, e As EventArgs) Handles butPriceChange.Click

        Try

            m_dtLastActivityUTC = DateTime.UtcNow
            m_blnTimeoutDisabled = True
            UsesScanner = False

            Dim posSelectedRow As dtSaleLinesRow = sdmSale.SelectedRow
            If posSelectedRow IsNot Nothing AndAlso posSelectedRow.Quantity > 0 Then
                Using objDialog As New frmPopupWeightAmount("Enter new price:", posSelectedRow.GrandTotal)
                    If objDialog.ShowDialog(g_objDisplayManager.PrimaryForm) = Windows.Forms.DialogResult.OK Then
                        Dim pgPricing As New Pricing(posSelectedRow.Quantity, posSelectedRow.Weight, posSelectedRow.WeightBased, posSelectedRow.Taxable)
                        pgPricing.PricePerLineIncTax = objDialog.Value

                        ' ManualPrice is set before the update because the call below passes
                        ' posSelectedRow.ManualPrice.
                        posSelectedRow.ManualPrice = True

                        ' SaleDisplayUpdateLine returns the updated row, so the saves below read
                        ' the new totals.
                        posSelectedRow = SaleDisplayUpdateLine(posSelectedRow.Index, posSelectedRow.Barcode, posSelectedRow.Description, posSelectedRow.WeightBased, posSelectedRow.Taxable, pgPricing.Quantity, pgPricing.Weight, pgPricing.PricePerItemExTax, pgPricing.TaxPerItem, posSelectedRow.OrigPricePerItem, posSelectedRow.OrigTaxPerItem, pgPricing.PricePerUnitIncTax, posSelectedRow.ManualWeight, posSelectedRow.ManualPrice, posSelectedRow.IsWeightCalculated, If(posSelectedRow.IsMetaGiftCardIDNull, Nothing, CType(posSelectedRow.MetaGiftCardID, Integer?)))

                        Dim dbSaleLine As DbPcsSaleProduct
                        Using objDBCon As New SqlConnection(g_strConnectionString)
                            objDBCon.Open()

                            dbSaleLine = DbPcsSaleProduct.LoadByID(posSelectedRow.SaleID, posSelectedRow.Index, objDBCon)
                            If dbSaleLine IsNot Nothing Then
                                dbSaleLine.fldSaleProductQuantity = pgPricing.Quantity
                                dbSaleLine.fldSaleProductWeight = pgPricing.Weight
                                dbSaleLine.fldSaleProductPrice = posSelectedRow.PriceTotal
                                dbSaleLine.fldSaleProductTax = posSelectedRow.TaxTotal
                                dbSaleLine.fldSaleProductPricePerUnit = pgPricing.PricePerUnitIncTax
                                dbSaleLine.fldSaleProductManualPrice = posSelectedRow.ManualPrice
                                dbSaleLine.fldSaleProductManualWeight = posSelectedRow.ManualWeight
                                dbSaleLine.IsWeightCalculated = posSelectedRow.IsWeightCalculated
                                dbSaleLine.Save(objDBCon)
                            End If

                            objDBCon.Close()
                        End Using

                        ApplicationMessager.OnSaleItemUpdated(posSelectedRow.SaleID,
                                                              posSelectedRow.Index,
                                                              posSelectedRow.Index,
                                                              posSelectedRow.Barcode,
                                                              posSelectedRow.Description,
                                                              posSelectedRow.WeightBased,
                                                              posSelectedRow.Taxable,
                                                              posSelectedRow.Quantity,
                                                              posSelectedRow.Weight,
                                                              posSelectedRow.PricePerUnitIncTax,
                                                              posSelectedRow.TaxPerItem,
                                                              posSelectedRow.PriceTotal,
                                                              posSelectedRow.TaxTotal,
                                                              posSelectedRow.GrandTotal,
                                                              posSelectedRow.ManualWeight,
                                                              posSelectedRow.ManualPrice,
                                                              posSelectedRow.IsWeightCalculated,
                                                              If(posSelectedRow.IsNotesNull, String.Empty, posSelectedRow.Notes),
                                                              False,
                                                              If(posSelectedRow.IsParentIndexNull, CType(Nothing, Integer?), posSelectedRow.ParentIndex),
                                                              False)


                        ' * Update the total.
                        UpdateSaleTotal()
                        UpdateFormState()
                    End If
                End Using
            End If

        Catch ex As Exception
            HandleError(ex)
        Finally
            UsesScanner = True
            m_dtLastActivityUTC = DateTime.UtcNow
            m_blnTimeoutDisabled = False
        End Try
    End Sub

    ''' <summary>
    ''' The designer sets the tick to every 15 seconds, so a logout can come up to one interval
    ''' after the limit is reached.
    ''' </summary>
    Private Sub timLoginTimer_Tick(sender As Object, e As EventArgs) Handles timLoginTimer.Tick
        ' *** Timer_Tick ***
        ' * This subroutine tracks the hold time this operator has had on the
        ' * current terminal and forces a logout (and hence Me close) after
        ' * an expire period.
        ' * The operator code bit is a special bit as this does not allow
        ' * relogging from the login Me
        ' *********************

        If Config.OperatorSingleLogon Then
            ' With single logon on, each tick refreshes this terminal's login record. When that
            ' reports the operator is no longer logged in here, the operator is logged out and the
            ' login form replaces this one.
            Dim blnIsLoggedIn As Boolean
            Using conDB As New SqlConnection(g_strConnectionString)
                conDB.Open()
                ' * Change the login time
                blnIsLoggedIn = DbPcsOperatorLoggedIn.UpdateOperatorLoggedIn(g_intOperatorCode, Settings.TerminalName, conDB)
                conDB.Close()
            End Using
            If Not blnIsLoggedIn Then
                BusinessLogic.OperatorLogout()
                g_objDisplayManager.ShowPrimaryForm(New frmSaleLogin)
            End If
        End If

        ' * check if auto log out is set and more than the timeout has elapsed since the last activity
        ' * Working in UTC time to elminate toher time zones 
        ' * Either when Daylight savings, changes or some nogo zone of Queensland

        If g_blnOperatorExpiryEnabled AndAlso Not m_blnTimeoutDisabled AndAlso (m_dtLastActivityUTC + g_tsOperatorExpiry) < DateTime.UtcNow Then
            ' The idle limit is skipped while m_blnTimeoutDisabled is set, so a dialog opened by a
            ' handler that sets it cannot time out. Times are in UTC so that daylight saving
            ' changes do not shorten or lengthen the wait. Example: last activity at 10:00:00 with
            ' a 5 minute expiry logs out on the first tick after 10:05:00.
            BusinessLogic.OperatorLogout()
            g_objDisplayManager.ShowPrimaryForm(New frmSaleLogin)
        End If

    End Sub

    '*********************************************************************************************************
    ' ********************************************* Sale And Order Display ***********************************
    '*********************************************************************************************************

    Private Sub SaleDisplayClearRows()
        ' *** SaleDisplayClearRows ***
        ' * Clear the sale lines from the sale and delete any blank rows
        ' *******************************************

        ' *********** Clear My Order Table *************
        ' * Remove all rows properly just clearing them down calls for an
        ' * error message when using the delete command
        m_dtSaleLines.Clear()

    End Sub

    ''' <summary>
    ''' Builds a line row and saves it straight away as a new stored sale line. The row comes from
    ''' NewdtSaleLinesRow but is not added to the table; the caller adds a copy through
    ''' SaleDisplayAddLine. No index, or -1, takes the next free index. Any other value is used as
    ''' given, so the caller must already have opened a gap there.
    ''' </summary>
    Private Function SaleDisplayCreateRow(lngSaleID As Long,
                                          intInsertIndex As Integer?,
                                          strProductCode As String,
                                          strBarcode As String,
                                          strDescription As String,
                                          pPricing As Pricing,
                                          decProductCostPrice As Decimal,
                                          blnManualWeight As Boolean,
                                          blnManualPrice As Boolean,
                                          decCostPrice As Decimal,
                                          strScannedBarcode As String,
                                          blnIsWeightCalculated As Boolean,
                                          gcGiftCard As GiftCard,
                                          intParentIndex As Integer?,
                                          pkiPosKitItem As DbPcsPosKitItem,
                                          pkPosKit As DbPcsPosKit) As dtSaleLinesRow
        ' *******************************************
        ' **Description**
        ' * If there is a gap then elt the database figure it out. No point doing double work.
        ' ********************
        ' *** SaleDisplayAddLine ***
        ' * Translate data from the products/barcodes table into 
        ' * the sale lines table with the propper calculations and
        ' * formatting
        ' *******************************************

        ' *********** Create a new row in the table *************
        Dim drNewRow As dtSaleLinesRow
        Dim intAssignedIndex As Integer
        If Not intInsertIndex.HasValue OrElse intInsertIndex.Value = -1 Then
            intAssignedIndex = GetNextSaleRowIndex()
        Else
            intAssignedIndex = intInsertIndex.Value
        End If

        drNewRow = m_dtSaleLines.NewdtSaleLinesRow

        ' * add all the data to the new row
        drNewRow.SaleID = lngSaleID
        drNewRow.Index = intAssignedIndex
        drNewRow.ProductCode = strProductCode
        drNewRow.Barcode = strBarcode
        drNewRow.Description = strDescription
        drNewRow.WeightBased = pPricing.WeightBased
        drNewRow.Taxable = pPricing.Taxable
        drNewRow.Quantity = pPricing.Quantity
        drNewRow.Weight = pPricing.Weight
        ' * Set the original price change
        ' * We need this for calculation stuff due to markdowns
        ' * do this before overwriting
        drNewRow.PricePerItem = pPricing.PricePerItemExTax
        drNewRow.TaxPerItem = pPricing.TaxPerItem
        ' The original price starts out equal to the current price. Markdowns and price changes
        ' move only the current price, and UpdateSaleTotal uses the difference between the two.
        drNewRow.OrigPricePerItem = pPricing.PricePerItemExTax
        drNewRow.OrigTaxPerItem = pPricing.TaxPerItem
        drNewRow.PriceTotal = pPricing.PricePerLineExTax
        drNewRow.TaxTotal = pPricing.TaxPerLine
        drNewRow.GrandTotal = RoundMoneyToWholeCents(drNewRow.PriceTotal + drNewRow.TaxTotal)
        drNewRow.PricePerUnitIncTax = pPricing.PricePerUnitIncTax
        drNewRow.ManualWeight = blnManualWeight
        drNewRow.ManualPrice = blnManualPrice
        drNewRow.CostPrice = decCostPrice
        drNewRow.IsWeightCalculated = blnIsWeightCalculated

        If strScannedBarcode IsNot Nothing Then
            drNewRow.ScannedBarcode = strScannedBarcode
        Else
            drNewRow.SetScannedBarcodeNull()
        End If

        If gcGiftCard IsNot Nothing Then
            drNewRow.MetaGiftCardID = gcGiftCard.GiftCardID
        End If

        ' A negative parent index is stored as no parent.
        If intParentIndex IsNot Nothing AndAlso intParentIndex.Value >= 0 Then
            drNewRow.ParentIndex = intParentIndex.Value
        Else
            drNewRow.SetParentIndexNull()
        End If

        If pkiPosKitItem IsNot Nothing Then
            drNewRow.PosKitItemID = pkiPosKitItem.PosKitItemID
        Else
            drNewRow.SetPosKitItemIDNull()
        End If


        If pkPosKit IsNot Nothing Then
            drNewRow.PosKitID = pkPosKit.PosKitID
        Else
            drNewRow.SetPosKitIDNull()
        End If

        With New DbPcsSaleProduct
            .fldSaleID = drNewRow.SaleID
            .fldSaleProductID = drNewRow.Index
            ' The stored product code field receives the barcode.
            .fldSaleProductCode = drNewRow.Barcode
            .fldSaleProductWeight = drNewRow.Weight
            .fldSaleProductPrice = drNewRow.PriceTotal
            .fldSaleProductQuantity = drNewRow.Quantity
            .fldSaleProductDescription = drNewRow.Description
            .fldSaleProductTax = drNewRow.TaxTotal
            .fldSaleProductPriceOrg = drNewRow.PricePerItem
            .fldSaleProductPricePerUnit = drNewRow.PricePerUnitIncTax
            .fldSaleProductManualWeight = drNewRow.ManualWeight
            .fldSaleProductManualPrice = drNewRow.ManualPrice
            .fldSaleProductWeightBased = drNewRow.WeightBased
            .GiftCardID = If(drNewRow.IsMetaGiftCardIDNull, CType(Nothing, Integer?), drNewRow.MetaGiftCardID)
            .ScannedBarcode = If(drNewRow.IsScannedBarcodeNull, Nothing, drNewRow.ScannedBarcode)
            .IsWeightCalculated = drNewRow.IsWeightCalculated
            .ParentSaleProductID = If(drNewRow.IsParentIndexNull, CType(Nothing, Integer?), drNewRow.ParentIndex)
            .PosKitItemID = If(drNewRow.IsPosKitItemIDNull, CType(Nothing, Guid?), drNewRow.PosKitItemID)
            .PosKitID = If(drNewRow.IsPosKitIDNull, CType(Nothing, Guid?), drNewRow.PosKitID)
            .Notes = Nothing
            .IsSpecial = False
            .PriceBreakPricePerUnitIncTax = drNewRow.PricePerUnitIncTax
            .PriceBreakTaxPerItem = drNewRow.TaxPerItem
            .Taxable = drNewRow.Taxable
            .ProductPLU = drNewRow.ProductCode
            .fldSaleProductCostPrice = decProductCostPrice
            .Printed = False
            .GiftCardCode = Nothing
            .IsPriceBreak = False

            Using objDBCon As New SqlConnection(g_strConnectionString)
                objDBCon.Open()
                .Save(objDBCon)
                objDBCon.Close()
            End Using

        End With

        Return drNewRow

    End Function

    ''' <summary>
    ''' Copies every field into a new row of m_dtSaleLines. Surcharge and price break are always
    ''' cleared, every added line is marked discountable, and a null weight-calculated flag becomes
    ''' False.
    ''' </summary>
    Private Sub SaleDisplayAddLine(drRow As dtSaleLinesRow)
        ' *** SaleDisplayAddLine ***
        ' * Copy row from one dtSaleLinesDataTable to the display table
        ' *******************************************

        ' *********** Create a new row in the table *************
        Dim drNewRow As dtSaleLinesRow
        drNewRow = m_dtSaleLines.NewdtSaleLinesRow

        ' * add all the data to the new row
        drNewRow.SaleID = drRow.SaleID
        drNewRow.Index = drRow.Index
        drNewRow.ProductCode = drRow.ProductCode
        drNewRow.Barcode = drRow.Barcode
        drNewRow.Description = drRow.Description
        drNewRow.WeightBased = drRow.WeightBased
        drNewRow.Taxable = drRow.Taxable
        drNewRow.Quantity = drRow.Quantity
        drNewRow.Weight = drRow.Weight
        drNewRow.PricePerItem = drRow.PricePerItem
        drNewRow.TaxPerItem = drRow.TaxPerItem
        drNewRow.OrigPricePerItem = drRow.OrigPricePerItem
        drNewRow.OrigTaxPerItem = drRow.OrigTaxPerItem
        drNewRow.PriceTotal = drRow.PriceTotal
        drNewRow.TaxTotal = drRow.TaxTotal
        drNewRow.GrandTotal = drRow.GrandTotal
        drNewRow.PricePerUnitIncTax = drRow.PricePerUnitIncTax
        drNewRow.ManualWeight = drRow.ManualWeight
        drNewRow.ManualPrice = drRow.ManualPrice
        drNewRow.CostPrice = drRow.CostPrice
        drNewRow.IsSurchargeRow = False
        drNewRow.IsDiscountable = True

        If drRow.IsScannedBarcodeNull Then
            drNewRow.SetScannedBarcodeNull()
        Else
            drNewRow.ScannedBarcode = drRow.ScannedBarcode
        End If

        If drRow.IsMetaGiftCardIDNull Then
            drNewRow.SetMetaGiftCardIDNull()
        Else
            drNewRow.MetaGiftCardID = drRow.MetaGiftCardID
        End If

        If drRow.IsIsWeightCalculatedNull Then
            drNewRow.IsWeightCalculated = False
        Else
            drNewRow.IsWeightCalculated = drRow.IsWeightCalculated
        End If

        If drRow.IsParentIndexNull Then
            drNewRow.SetParentIndexNull()
        Else
            drNewRow.ParentIndex = drRow.ParentIndex
        End If

        If drRow.IsPosKitItemIDNull Then
            drNewRow.SetPosKitItemIDNull()
        Else
            drNewRow.PosKitItemID = drRow.PosKitItemID
        End If

        If drRow.IsPosKitIDNull Then
            drNewRow.SetPosKitIDNull()
        Else
            drNewRow.PosKitID = drRow.PosKitID
        End If

        drNewRow.IsPriceBreak = False
        m_dtSaleLines.AdddtSaleLinesRow(drNewRow)
    End Sub

    ''' <summary>
    ''' Finds the row by Index and overwrites it. Totals ignore weight and are simply price ×
    ''' quantity and tax × quantity. Example: 3.00 and 0.30 at quantity 3 give 9.00, 0.90 and a
    ''' grand total of 9.90. AcceptChanges then marks the row as unchanged.
    ''' </summary>
    Private Function SaleDisplayUpdateLine(intIndex As Integer,
                                           strBarcode As String,
                                           strDescription As String,
                                           blnWeightBased As Boolean,
                                           blnTaxable As Boolean,
                                           intQuantity As Integer,
                                           decWeight As Decimal,
                                           decPricePerItem As Decimal,
                                           decTaxPerItem As Decimal,
                                           decOrigPricePerItem As Decimal,
                                           decOrigTaxPerItem As Decimal,
                                           decPricePerUnitIncTax As Decimal,
                                           blnManualWeight As Boolean,
                                           blnManualPrice As Boolean,
                                           blnIsWeightCalculated As Boolean,
                                           intGiftCardID As Integer?) As dtSaleLinesRow
        ' *** SaleDisplayUpdateLine ***
        ' * Update an existing line in the table with new data
        ' *******************************************

        ' *********** Work through the table to find the line *************
        Dim dtLine As dtSaleLinesRow = Nothing
        For Each dtLine In m_dtSaleLines.Rows

            ' * find the line to update, using the row index
            If dtLine.Index = intIndex Then

                ' *********** Found the line to update *************

                ' *********** Update The Display Table *************
                ' * update all the details
                dtLine.Barcode = strBarcode
                dtLine.Description = strDescription
                dtLine.WeightBased = blnWeightBased
                dtLine.Taxable = blnTaxable
                dtLine.Quantity = intQuantity
                dtLine.Weight = decWeight
                dtLine.PricePerItem = decPricePerItem
                dtLine.TaxPerItem = decTaxPerItem
                dtLine.PriceTotal = decPricePerItem * intQuantity
                dtLine.TaxTotal = decTaxPerItem * intQuantity
                dtLine.GrandTotal = RoundMoneyToWholeCents((decPricePerItem + decTaxPerItem) * intQuantity)
                dtLine.PricePerUnitIncTax = decPricePerUnitIncTax
                dtLine.ManualWeight = blnManualWeight
                dtLine.ManualPrice = blnManualPrice
                dtLine.OrigPricePerItem = decOrigPricePerItem
                dtLine.OrigTaxPerItem = decOrigTaxPerItem
                dtLine.IsWeightCalculated = blnIsWeightCalculated
                If intGiftCardID IsNot Nothing Then
                    dtLine.MetaGiftCardID = intGiftCardID.Value
                Else
                    dtLine.SetMetaGiftCardIDNull()
                End If

                dtLine.AcceptChanges()
                Exit For
            End If
        Next

        Return dtLine
    End Function

    ''' <summary>
    ''' Clears and refills the line table from the stored sale, announcing each row to the displays
    ''' without the new-item flag. The loaded table is disposed in Finally even if a handler throws.
    ''' </summary>
    Private Sub SaleDisplayPopulateSale()
        ' *** LoadSale ***
        ' * populate the CurrentSale variable 
        ' *******************************************

        ' *********** Load up the sale from the cache, pull that cache from the database *************
        m_dtSaleLines.Clear()
        Dim dtSaleLines As dtSaleLinesDataTable = BusinessLogic.LoadSale(Me.SaleID)
        Dim sale As dtSaleLinesRow

        Try
            For Each sale In dtSaleLines
                ' ImportRow copies the row's values and state into m_dtSaleLines, because a row
                ' that belongs to another table cannot be added directly.
                m_dtSaleLines.ImportRow(sale)
                ApplicationMessager.OnSaleItemAdded(sale.SaleID,
                                                    sale.Index,
                                                    sale.Barcode,
                                                    sale.Description,
                                                    sale.WeightBased,
                                                    sale.Taxable,
                                                    sale.Quantity,
                                                    sale.Weight,
                                                    sale.PricePerUnitIncTax,
                                                    sale.TaxPerItem,
                                                    sale.PriceTotal,
                                                    sale.TaxTotal,
                                                    sale.GrandTotal,
                                                    sale.ManualWeight,
                                                    sale.ManualPrice,
                                                    sale.IsWeightCalculated,
                                                    If(sale.IsNotesNull, String.Empty, sale.Notes),
                                                    False,
                                                    If(sale.IsParentIndexNull, CType(Nothing, Integer?), sale.ParentIndex),
                                                    Not sale.IsIsSpecialNull AndAlso sale.IsSpecial)
            Next
        Finally
            dtSaleLines.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' After a handled error, reloads this shift's incomplete sale so the screen matches the
    ''' database, or resets to idle when there is none. If that recovery itself throws, the original
    ''' exception is logged as fatal.
    ''' </summary>
    Private Sub HandleError(ex As Exception)

        Try
            SaleID = BusinessLogic.GetShiftIncompleteSale(g_lngShiftID)
            If SaleID >= 0 Then
                Using objDBCon As New SqlClient.SqlConnection(g_strConnectionString)
                    objDBCon.Open()
                    ' * Load the sale
                    m_sSale = DbPcsSale.LoadByID(SaleID, objDBCon)
                    objDBCon.Close()
                End Using

            End If

            ' With no sale, this clears the total box.
            UpdateSaleTotal()
            If SaleID >= 0 Then
                PopulateSale()

                ' * Set the order as being on pause. The next user can either
                ApplicationMessager.OnSaleResume(SaleID)
            Else
                ApplicationMessager.OnSaleIdle()

            End If


        Catch exError As Exception
            Log.LogFatal("Fatal error in sales screen", ex)
            HandleFatalError(ex)
        End Try

        Log.LogError("Recoverable error in sales screen", ex)
        HandleRecoverableError(ex)
    End Sub

    ''' <summary>
    ''' Category filtering is case-insensitive on the description. An empty CategoryDisplayList
    ''' shows every active category.
    ''' </summary>
    Private Sub LoadCategories()
        Dim lstCategoryDisplayList As List(Of String) = Nothing
        If Config.CategoryDisplayList.Count > 0 Then
            ' * we want to put a filter on the categories
            ' * reload the table with the new filtered version to put into the combo box
            lstCategoryDisplayList = New List(Of String)
            For Each strItem As String In Config.CategoryDisplayList
                lstCategoryDisplayList.Add(strItem.ToLower)
            Next

        End If


        ' * Load The Categories
        Dim dtCategoryData As List(Of DbPcsProductCategory)
        Using objDBCon As New SqlClient.SqlConnection(g_strConnectionString)
            objDBCon.Open()
            dtCategoryData = DbPcsProductCategory.LoadAllActive(objDBCon)
            objDBCon.Close()
        End Using

        ' ******* Filter Categories If required ******
        m_lstProductCategories = New List(Of DbPcsProductCategory)
        For Each pcProductCategory As DbPcsProductCategory In dtCategoryData
            If lstCategoryDisplayList Is Nothing OrElse lstCategoryDisplayList.Contains(pcProductCategory.fldProductCategoryDescription.ToLower) Then
                m_lstProductCategories.Add(pcProductCategory)
            End If
        Next

        ' Add the strings to the combobox
        m_lstProductCategories.Sort(Function(left, right)
                                        ' Categories with a sort order come first, in ascending
                                        ' order, and those without go last. Equal orders fall back
                                        ' to the category ID, so the order repeats between loads.
                                        If left.ProductCategorySortOrder Is Nothing AndAlso right.ProductCategorySortOrder Is Nothing Then
                                            Return 0
                                        ElseIf left.ProductCategorySortOrder Is Nothing AndAlso right.ProductCategorySortOrder IsNot Nothing Then
                                            Return 1
                                        ElseIf left.ProductCategorySortOrder IsNot Nothing AndAlso right.ProductCategorySortOrder Is Nothing Then
                                            Return -1
                                        ElseIf left.ProductCategorySortOrder.Value = right.ProductCategorySortOrder.Value Then
                                            Return left.fldProductCategoryID.CompareTo(right.fldProductCategoryID)
                                        Else
                                            Return left.ProductCategorySortOrder.Value.CompareTo(right.ProductCategorySortOrder.Value)
                                        End If
                                    End Function)
        clCategories.DisplayField = "fldProductCategoryDescription"
        clCategories.CategoryTable = m_lstProductCategories

    End Sub

    Private Sub LoadDiscountTypes()
        Using objDBCon As New SqlClient.SqlConnection(g_strConnectionString)
            objDBCon.Open()
            ' Only active discount types are loaded, keyed by their ID.
            m_lDiscountType = DbPcsDiscountType.LoadAllActive(objDBCon).ToLookup(Function(dt) dt.fldDiscountTypeID)

            objDBCon.Close()
        End Using
    End Sub

    Private Sub LoadProducts()
        ' *** LoadProducts ***
        ' * This loads the cahced products into the Combo List
        ' * Add the strings to the combobox
        ' *********************************************************
        ' *********** Clean and Add the Data to the control *************
        m_ocDisplayedProducts = New ObservableCollection(Of DbPcsProduct)
        ' The product menu starts empty and is filled when a category is clicked. The menu holds
        ' this ObservableCollection, so later Clear and Add calls update it.
        pmMenu.ProductTable = m_ocDisplayedProducts
    End Sub

    Private Sub LoadKits()
        Using objDBCon As New SqlClient.SqlConnection(g_strConnectionString)
            objDBCon.Open()
            m_lstPosKits = DbPcsPosKit.LoadAllActive(objDBCon)
            objDBCon.Close()
        End Using

        ' Kits without a sort order go last. Equal orders have no tie-breaker, and List.Sort is
        ' not stable, so their order can vary between loads.
        m_lstPosKits.Sort(Function(left, right)
                              If left.PosKitSortOrder Is Nothing AndAlso right.PosKitSortOrder Is Nothing Then
                                  Return 0
                              ElseIf left.PosKitSortOrder Is Nothing AndAlso right.PosKitSortOrder IsNot Nothing Then
                                  Return 1
                              ElseIf left.PosKitSortOrder IsNot Nothing AndAlso right.PosKitSortOrder Is Nothing Then
                                  Return -1
                              Else
                                  Return left.PosKitSortOrder.Value.CompareTo(right.PosKitSortOrder.Value)
                              End If
                          End Function)

        kmKits.KitTable = m_lstPosKits
    End Sub

    Private Sub clCategories_CategoryClicked(sender As Object, e As CategoryList.CategoryClickedEventArgs) Handles clCategories.CategoryClicked
        ' When the user selects a category
        Dim lstProducts As New List(Of DbPcsProduct)
        Dim intCategoryId As Integer

        ' Display the corresponding products
        intCategoryId = e.Row.fldProductCategoryID
        ' Load the products
        Using objDBCon As New SqlClient.SqlConnection(g_strConnectionString)
            objDBCon.Open()
            lstProducts = DbPcsProduct.LoadAllByCategoryIDWeightBase(intCategoryId, False, objDBCon)
            objDBCon.Close()
        End Using

        ' Products without a sort order go last, and equal orders fall back to the product code.
        lstProducts.Sort(Function(left, right)
                             If Not left.ProductPosSortOrder.HasValue AndAlso Not right.ProductPosSortOrder.HasValue Then
                                 Return 0
                             ElseIf Not left.ProductPosSortOrder.HasValue AndAlso right.ProductPosSortOrder.HasValue Then
                                 Return 1
                             ElseIf left.ProductPosSortOrder.HasValue AndAlso Not right.ProductPosSortOrder.HasValue Then
                                 Return -1
                             ElseIf left.ProductPosSortOrder.Value = right.ProductPosSortOrder.Value Then
                                 Return left.fldProductCode.CompareTo(right.fldProductCode)
                             Else
                                 Return left.ProductPosSortOrder.Value.CompareTo(right.ProductPosSortOrder.Value)
                             End If
                         End Function)

        m_ocDisplayedProducts.Clear()
        For Each pProduct As DbPcsProduct In lstProducts
            m_ocDisplayedProducts.Add(pProduct)
            ' Stops once PRODUCT_LIST_LIMIT products have been added; the rest of the category is
            ' not shown.
            If m_ocDisplayedProducts.Count >= PRODUCT_LIST_LIMIT Then
                Return
            End If
        Next
    End Sub

    '*********************************************************************************************************
    ' ******************************************** ROW CHANGE **************************************************
    '*********************************************************************************************************
    Private Sub RemoveRow(drRow As dtSaleLinesRow, Optional blnIncludeChildren As Boolean = True)
        If blnIncludeChildren Then
            Dim lstRows As New List(Of dtSaleLinesRow)
            For Each drRow2 As dtSaleLinesRow In Me.m_dtSaleLines
                If Not drRow2.IsParentIndexNull AndAlso drRow2.ParentIndex = drRow.Index Then
                    lstRows.Add(drRow2)
                End If
            Next
            For Each drRow2 As dtSaleLinesRow In lstRows
                RemoveRow(drRow2)
            Next
        End If
        Dim dbpSaleProduct As DbPcsSaleProduct
        Using objDBCon As New SqlClient.SqlConnection(g_strConnectionString)
            objDBCon.Open()
            dbpSaleProduct = DbPcsSaleProduct.LoadByID(drRow.SaleID, drRow.Index, objDBCon)
            If dbpSaleProduct IsNot Nothing Then
                dbpSaleProduct.Delete(objDBCon)
            End If
            objDBCon.Close()
        End Using

        ApplicationMessager.OnSaleItemRemoved(drRow.SaleID, drRow.Index)

        ' The row leaves the table last, after its SaleID and Index have been used.
        m_dtSaleLines.RemovedtSaleLinesRow(drRow)
    End Sub

    ''' <summary>
    ''' Turns a kit into standalone lines. Each item is repriced at its product's current price, and
    ''' its quantity is multiplied by the kit quantity: 2 kits with 3 of an item give 6. Items move
    ''' to the kit's own parent, or become root rows, and the kit row is deleted. Returns False
    ''' before changing anything if any item's barcode has no active product.
    ''' </summary>
    Private Function DeconstructKit(drKitRow As dtSaleLinesRow) As Boolean
        ' * Find the children of the kit.
        ' * Look up their original values and use the values to set the pricing.
        ' * Convert from being part of a kit to being single products.
        Dim lstSaleRows As New List(Of dtSaleLinesRow)
        Dim lstSaleBarcodes As New List(Of String)
        For Each drSaleRow As dtSaleLinesRow In Me.m_dtSaleLines.Rows
            If Not drSaleRow.IsParentIndexNull AndAlso drSaleRow.ParentIndex = drKitRow.Index Then
                lstSaleRows.Add(drSaleRow)
                If Not lstSaleBarcodes.Contains(drSaleRow.Barcode) Then
                    lstSaleBarcodes.Add(drSaleRow.Barcode)
                End If
            End If
        Next

        Dim intParentIndex As Integer?
        If drKitRow.IsParentIndexNull Then
            intParentIndex = Nothing
        Else
            intParentIndex = drKitRow.ParentIndex
        End If

        ' * Find the products
        Dim lstProductsAll As List(Of DbPcsProduct)
        Using objDBCon As New SqlClient.SqlConnection(g_strConnectionString)
            objDBCon.Open()
            lstProductsAll = DbPcsProduct.LoadAllActive(objDBCon)
            objDBCon.Close()
        End Using

        ' * Ascertain the pricing for each product
        ' * If they can't all be found then fail
        Dim dicTax As New Dictionary(Of String, Boolean)
        Dim dicPrice As New Dictionary(Of String, Decimal)
        ' Each barcode is listed once, so a product appearing in several items is looked up only
        ' once.
        For Each strBarcode As String In lstSaleBarcodes
            Dim pProductFound As DbPcsProduct = (From p As DbPcsProduct In lstProductsAll
                                                 Where p.fldProductEANBarcode = strBarcode).FirstOrDefault
            If pProductFound IsNot Nothing Then
                dicPrice.Add(strBarcode, pProductFound.fldProductPrice.Value)
                dicTax.Add(strBarcode, pProductFound.fldProductTax.Value)
            Else
                Return False
            End If
        Next

        Using objDBCon As New SqlClient.SqlConnection(g_strConnectionString)
            objDBCon.Open()
            For Each drSaleLine As dtSaleLinesRow In lstSaleRows
                Dim pgPricing As New Pricing(drSaleLine.Quantity * drKitRow.Quantity, drSaleLine.Weight, drSaleLine.WeightBased, dicTax(drSaleLine.Barcode))
                pgPricing.PricePerUnitExTax = dicPrice(drSaleLine.Barcode)

                ' * Update the Sale Line data
                drSaleLine.Quantity = pgPricing.Quantity
                drSaleLine.PricePerItem = pgPricing.PricePerItemExTax
                drSaleLine.TaxPerItem = pgPricing.TaxPerItem
                drSaleLine.OrigPricePerItem = pgPricing.PricePerItemExTax
                drSaleLine.OrigTaxPerItem = pgPricing.TaxPerItem
                drSaleLine.PriceTotal = pgPricing.PricePerLineExTax
                drSaleLine.TaxTotal = pgPricing.TaxPerLine
                drSaleLine.GrandTotal = RoundMoneyToWholeCents(drSaleLine.PriceTotal + drSaleLine.TaxTotal)
                drSaleLine.PricePerUnitIncTax = pgPricing.PricePerUnitIncTax

                'Need to unlink the old normal product from the kit. 
                drSaleLine.SetPosKitIDNull()
                drSaleLine.SetPosKitItemIDNull()

                ' * Update the Child DB Sale Lines
                Dim dbpSaleProduct As DbPcsSaleProduct = DbPcsSaleProduct.LoadByID(drSaleLine.SaleID, drSaleLine.Index, objDBCon)
                If intParentIndex IsNot Nothing Then
                    drSaleLine.ParentIndex = intParentIndex.Value
                    dbpSaleProduct.ParentSaleProductID = intParentIndex.Value
                Else
                    drSaleLine.SetParentIndexNull()
                    dbpSaleProduct.ParentSaleProductID = Nothing
                End If

                dbpSaleProduct.PosKitID = Nothing
                dbpSaleProduct.PosKitItemID = Nothing

                dbpSaleProduct.fldSaleProductQuantity = pgPricing.Quantity
                dbpSaleProduct.fldSaleProductPrice = drSaleLine.PriceTotal
                dbpSaleProduct.fldSaleProductTax = drSaleLine.TaxTotal
                dbpSaleProduct.fldSaleProductPriceOrg = (pgPricing.PricePerItemExTax * drSaleLine.Quantity)
                dbpSaleProduct.fldSaleProductPricePerUnit = pgPricing.PricePerUnitIncTax
                dbpSaleProduct.Save(objDBCon)

                ApplicationMessager.OnSaleItemUpdated(drSaleLine.SaleID,
                                                      drSaleLine.Index,
                                                      drSaleLine.Index,
                                                      drSaleLine.Barcode,
                                                      drSaleLine.Description,
                                                      drSaleLine.WeightBased,
                                                      drSaleLine.Taxable,
                                                      drSaleLine.Quantity,
                                                      drSaleLine.Weight,
                                                      drSaleLine.PricePerUnitIncTax,
                                                      drSaleLine.TaxPerItem,
                                                      drSaleLine.PriceTotal,
                                                      drSaleLine.TaxTotal,
                                                      drSaleLine.GrandTotal,
                                                      drSaleLine.ManualWeight,
                                                      drSaleLine.ManualPrice,
                                                      drSaleLine.IsWeightCalculated,
                                                      If(drSaleLine.IsNotesNull, String.Empty, drSaleLine.Notes),
                                                      False,
                                                      If(drSaleLine.IsParentIndexNull, CType(Nothing, Integer?), drSaleLine.ParentIndex),
                                                      False)
            Next

            Dim dbpSaleKitProduct As DbPcsSaleProduct = DbPcsSaleProduct.LoadByID(drKitRow.SaleID, drKitRow.Index, objDBCon)
            If dbpSaleKitProduct IsNot Nothing Then
                dbpSaleKitProduct.Delete(objDBCon)
            End If
            objDBCon.Close()
        End Using

        ApplicationMessager.OnSaleItemRemoved(drKitRow.SaleID, drKitRow.Index)

        m_dtSaleLines.RemovedtSaleLinesRow(drKitRow)


        Return True
    End Function

    '*********************************************************************************************************
    ' ******************************************** LINE INSERTION CONFIGURATION *****************************************
    '*********************************************************************************************************
    Private Function GetNextSaleRowIndex() As Integer
        ' * Hacktastic but the best way to do this would be somethign like this at the end of all the operations
        Dim drtemp1 As dtSaleLinesRow
        ' An empty sale yields 1, so line indexes start at 1, the same base ConsolidateSaleIndexes
        ' uses.
        Dim intMax As Integer = 0
        For Each drtemp1 In m_dtSaleLines.Rows
            If drtemp1.Index > intMax Then
                intMax = drtemp1.Index
            End If
        Next
        Return intMax + 1
    End Function

    ''' <summary>
    ''' Picks the index for a new line so that it lands directly after the selected root row and its
    ''' direct children. Returns Nothing, meaning append at the end, when no root row is selected or
    ''' when no other root row follows it.
    ''' </summary>
    Private Function GetInsertIndex() As Integer?
        ' *********************************************************************
        ' ** Work out which line to insert before.
        ' Start with the Selected row.
        ' * Put the product on top
        ' If this sopot has no children (ie it is not a kit) then put
        ' the new product on top.
        ' if this can't be found then put it at the start
        Dim drRow As dtSaleLinesRow = sdmSale.SelectedRootRow
        If drRow IsNot Nothing Then
            Dim intRootRowIndex As Integer = drRow.Index
            Dim blnNoContents As Boolean = True
            ' Looks for any root row after the selected one. If there is none, the new line would
            ' go to the end anyway, so the append path is used.
            For Each drRow2 As dtSaleLinesRow In m_dtSaleLines.Select(Function(i) i).OrderBy(Function(i) i.Index)
                If drRow2.IsParentIndexNull AndAlso drRow2.Index > intRootRowIndex Then
                    blnNoContents = False
                    Exit For
                End If
            Next
            If Not blnNoContents Then
                Dim intMaxRoorRow As Integer = intRootRowIndex
                For Each drRow2 As dtSaleLinesRow In m_dtSaleLines.Where(Function(i) Not i.IsParentIndexNull AndAlso i.ParentIndex = intRootRowIndex).Select(Function(i) i)
                    If intMaxRoorRow < drRow2.Index Then
                        intMaxRoorRow = drRow2.Index
                    End If
                Next
                intMaxRoorRow += 1
                ' This is one past the highest direct child, or one past the root when it has no
                ' children. Example: root 4 with children 5 and 6, followed by root 7, returns 7.
                ' The caller then opens a gap, so root 7 moves to 8. Grandchildren are not
                ' counted.
                Return intMaxRoorRow
            End If
        End If


        ' * Throw to the bottom
        Return Nothing

    End Function

    '*********************************************************************************************************
    ' ******************************************* Adding Products and Kits *************************************
    '*********************************************************************************************************

    Private Sub AddProduct(pProduct As Product,
                           intInsertAt As Integer?,
                           strBarcode As String,
                           intQuantity As Integer,
                           decWeight As Decimal,
                           decLineTotal As Decimal,
                           blnWeightBased As Boolean,
                           blnPriceIncludesTax As Boolean,
                           blnWeightManualEntry As Boolean,
                           blnPriceManualEntry As Boolean,
                           blnPrintLabel As Boolean,
                           blnIsWeightCalculated As Boolean,
                           gcGiftCard As GiftCard)

        If pProduct Is Nothing Then
            Return
        End If
        ' ********************
        ' * Create a row. Save it in the Sale and Display it.
        ' * Print a label if required
        '*******************

        Dim pgPricing As New Pricing(intQuantity, decWeight, blnWeightBased, pProduct.Taxable)
        If blnPriceIncludesTax Then
            pgPricing.PricePerItemIncTax = decLineTotal
        Else
            pgPricing.PricePerItemExTax = decLineTotal
        End If

        Dim drRowNewSale As dtSaleLinesRow
        If intInsertAt IsNot Nothing Then
            ' * Insert this at a point in the data table.
            CreateSaleRowGap(intInsertAt.Value, 1)
            drRowNewSale = SaleDisplayCreateRow(SaleID, intInsertAt, pProduct.ProductCode, pProduct.Barcode, pProduct.Description, pgPricing, pProduct.ProductCostPrice, blnWeightManualEntry, blnPriceManualEntry, pProduct.PricePerUnitExTax, strBarcode, blnIsWeightCalculated, gcGiftCard, Nothing, Nothing, Nothing)
        Else
            ' * Add this line to the end of the data table.
            drRowNewSale = SaleDisplayCreateRow(SaleID, Nothing, pProduct.ProductCode, pProduct.Barcode, pProduct.Description, pgPricing, pProduct.ProductCostPrice, blnWeightManualEntry, blnPriceManualEntry, pProduct.PricePerUnitExTax, strBarcode, blnIsWeightCalculated, gcGiftCard, Nothing, Nothing, Nothing)
        End If
        SaleDisplayAddLine(drRowNewSale)

        ' * update the total order amount
        UpdateSaleTotal()

        ApplicationMessager.OnSaleItemAdded(drRowNewSale.SaleID,
                                            drRowNewSale.Index,
                                            drRowNewSale.Barcode,
                                            drRowNewSale.Description,
                                            drRowNewSale.WeightBased,
                                            drRowNewSale.Taxable,
                                            drRowNewSale.Quantity,
                                            drRowNewSale.Weight,
                                            drRowNewSale.PricePerUnitIncTax,
                                            drRowNewSale.TaxPerItem,
                                            drRowNewSale.PriceTotal,
                                            drRowNewSale.TaxTotal,
                                            drRowNewSale.GrandTotal,
                                            drRowNewSale.ManualWeight,
                                            drRowNewSale.ManualPrice,
                                            drRowNewSale.IsWeightCalculated,
                                            If(drRowNewSale.IsNotesNull, String.Empty, drRowNewSale.Notes),
                                            True,
                                            Nothing,
                                            False)


        If blnPrintLabel AndAlso Settings.LabelPrintingEnable Then
            Using dt As New DataTable("label")
                If blnWeightBased Then
                    dt.Columns.Add("Product", GetType(String))
                    dt.Columns.Add("GTIN", GetType(String))
                    dt.Columns.Add("PLU", GetType(String))
                    dt.Columns.Add("Weight", GetType(String))
                    dt.Columns.Add("PricePerUnit", GetType(String))
                    dt.Columns.Add("PriceExGST", GetType(String))
                    dt.Columns.Add("PriceTotal", GetType(String))
                    dt.Rows.Add(pProduct.Description, pProduct.Barcode.PadLeft(13, "0"c), pProduct.ProductCode, decWeight.ToString("0.###"),
                                pgPricing.PricePerUnitIncTax.ToString("0.##"), pgPricing.PricePerLineExTax.ToString("0.##"), pgPricing.PricePerLineIncTax.ToString("0.##"))
                    If String.IsNullOrEmpty(pProduct.NutritionIngredients) Then
                        If Settings.LabelPrintingWeightLabelList.Count > 0 Then
                            For Each strPrinter As String In Settings.LabelPrintingWeightLabelList
                                g_lpLabelPrinter.PrintLabelFile(strPrinter, dt, Settings.LabelPrintingPrinter)
                            Next
                        Else
                            g_lpLabelPrinter.PrintLabelName("ProductLabelWeight", dt, Settings.LabelPrintingPrinter)
                        End If

                    Else
                        If Settings.LabelPrintingWeightLabelNIList.Count > 0 Then
                            For Each strPrinter As String In Settings.LabelPrintingWeightLabelNIList
                                g_lpLabelPrinter.PrintLabelFile(strPrinter, dt, Settings.LabelPrintingPrinter)
                            Next
                        Else
                            g_lpLabelPrinter.PrintLabelName("ProductLabelWeightNI", dt, Settings.LabelPrintingPrinter)
                        End If
                    End If

                Else
                    dt.Columns.Add("Product", GetType(String))
                    dt.Columns.Add("EAN", GetType(String))
                    dt.Columns.Add("PLU", GetType(String))
                    dt.Columns.Add("PriceExGST", GetType(String))
                    dt.Columns.Add("PriceTotal", GetType(String))
                    dt.Rows.Add(pProduct.Description, pProduct.Barcode.PadLeft(12, "0"c), pProduct.ProductCode,
                                pgPricing.PricePerLineExTax.ToString("0.##"), pgPricing.PricePerLineIncTax.ToString("0.##"))
                    If String.IsNullOrEmpty(pProduct.NutritionIngredients) Then
                        If Settings.LabelPrintingQuantityLabelList.Count > 0 Then
                            For Each strPrinter As String In Settings.LabelPrintingQuantityLabelList
                                g_lpLabelPrinter.PrintLabelFile(strPrinter, dt, Settings.LabelPrintingPrinter)
                            Next
                        Else
                            g_lpLabelPrinter.PrintLabelName("ProductLabelQuantity", dt, Settings.LabelPrintingPrinter)
                        End If

                    Else
                        If Settings.LabelPrintingQuantityLabelNIList.Count > 0 Then
                            For Each strPrinter As String In Settings.LabelPrintingQuantityLabelNIList
                                g_lpLabelPrinter.PrintLabelFile(strPrinter, dt, Settings.LabelPrintingPrinter)
                            Next
                        Else
                            g_lpLabelPrinter.PrintLabelName("ProductLabelQuantityNI", dt, Settings.LabelPrintingPrinter)
                        End If
                    End If

                End If
            End Using

        End If

        UpdateFormState()
    End Sub


    ''' <summary>
    ''' Changes a line's quantity or weight while keeping both its current price and its original
    ''' price. Weight-based lines get the new weight and have ManualWeight set; other lines get the
    ''' new quantity.
    ''' </summary>
    Private Sub ChangeSaleLineAmount(drRow As dtSaleLinesRow, decNewAmount As Decimal)
        ' **********************************************
        ' * Update It in the Pos Display.
        ' * Save the sale line in the sale reference
        ' * Create a new Sale Product reference
        ' * add quantity.
        '***********************************************

        Dim pgAmount As New Pricing(drRow.Quantity, drRow.Weight, drRow.WeightBased, drRow.Taxable)
        Dim pgAmountOriginal As New Pricing(drRow.Quantity, drRow.Weight, drRow.WeightBased, drRow.Taxable)

        pgAmount.PricePerItemExTax = drRow.PricePerItem
        ' A second Pricing at the original price keeps the markdown measurable after the amount
        ' changes.
        pgAmountOriginal.PricePerItemExTax = drRow.OrigPricePerItem

        If drRow.WeightBased Then
            pgAmount.Weight = decNewAmount
            pgAmountOriginal.Weight = decNewAmount
            drRow.ManualWeight = True
        Else
            pgAmount.Quantity = decNewAmount
            pgAmountOriginal.Quantity = decNewAmount
        End If

        drRow = SaleDisplayUpdateLine(drRow.Index, drRow.Barcode, drRow.Description, drRow.WeightBased, drRow.Taxable, pgAmount.Quantity, pgAmount.Weight, pgAmount.PricePerItemExTax, pgAmount.TaxPerItem, pgAmountOriginal.PricePerItemExTax, pgAmountOriginal.TaxPerItem, pgAmount.PricePerUnitIncTax, drRow.ManualWeight, drRow.ManualPrice, drRow.IsWeightCalculated, If(drRow.IsMetaGiftCardIDNull, Nothing, CType(drRow.MetaGiftCardID, Integer?)))

        Using objDBCon As New SqlClient.SqlConnection(g_strConnectionString)
            objDBCon.Open()
            Dim dbpSaleLine As DbPcsSaleProduct = DbPcsSaleProduct.LoadByID(drRow.SaleID, drRow.Index, objDBCon)
            dbpSaleLine.fldSaleProductQuantity = pgAmount.Quantity
            dbpSaleLine.fldSaleProductWeight = pgAmount.Weight
            dbpSaleLine.fldSaleProductPrice = drRow.PriceTotal
            ' The stored original price is the original per-item price multiplied by the quantity.
            dbpSaleLine.fldSaleProductPriceOrg = (pgAmountOriginal.PricePerItemExTax * drRow.Quantity)
            dbpSaleLine.fldSaleProductTax = drRow.TaxTotal
            dbpSaleLine.fldSaleProductPricePerUnit = pgAmount.PricePerUnitIncTax
            dbpSaleLine.fldSaleProductManualPrice = drRow.ManualPrice
            dbpSaleLine.fldSaleProductManualWeight = drRow.ManualWeight
            dbpSaleLine.Save(objDBCon)
            objDBCon.Close()
        End Using

        ApplicationMessager.OnSaleItemUpdated(drRow.SaleID, drRow.Index, drRow.Index, drRow.Barcode, drRow.Description, drRow.WeightBased, drRow.Taxable, drRow.Quantity, drRow.Weight, drRow.PricePerUnitIncTax, drRow.TaxPerItem, drRow.PriceTotal, drRow.TaxTotal, drRow.GrandTotal, drRow.ManualWeight, drRow.ManualPrice, drRow.IsWeightCalculated, If(drRow.IsNotesNull, String.Empty, drRow.Notes), False, If(drRow.IsParentIndexNull, CType(Nothing, Integer?), drRow.ParentIndex), False)
    End Sub

    ''' <summary>
    ''' Opens room for intLength new rows starting at intStartIndex. If any row already sits in that
    ''' range, every row at or above intStartIndex moves up far enough to free the whole range. If
    ''' the range is already empty, nothing moves.
    ''' </summary>
    Private Sub CreateSaleRowGap(intStartIndex As Integer, intLength As Integer)
        ' if there is already a gap there don't add children and also don't push back children.
        Dim blnGap As Boolean = False
        Dim intChildIndex As Integer = Integer.MaxValue
        For Each drtemp As dtSaleLinesRow In Me.m_dtSaleLines
            If drtemp.Index >= intStartIndex AndAlso drtemp.Index < intStartIndex + intLength Then
                blnGap = True
                If intChildIndex >= drtemp.Index Then
                    intChildIndex = drtemp.Index
                End If
            End If
        Next
        If blnGap Then
            ' The shift is measured from the lowest occupied index in the range. Example: start 3,
            ' length 2, with rows at 3, 4 and 5, gives 3 + 2 - 3 = 2, so those rows move to 5, 6
            ' and 7. If only 4 and 5 are occupied, the shift is 1: row 4 becomes 5, row 5 becomes
            ' 6, and 3 and 4 are left free.
            Dim intIndexChangeSize As Integer = intStartIndex + intLength - intChildIndex
            ' Rows are moved from the highest index down, so a row is never renumbered onto an
            ' index another row still holds. Rows below intStartIndex never move.
            For Each drRow2 As dtSaleLinesRow In m_dtSaleLines.Select(Function(i) i).Where(Function(i) i.Index >= intStartIndex).OrderByDescending(Function(i) i.Index)
                ChangeSaleRowIndex(drRow2, drRow2.Index + intIndexChangeSize)
            Next


        End If

    End Sub

    ''' <summary>
    ''' Renumbers the sale so that root rows and their children form one unbroken run starting at 1.
    ''' Each root is followed directly by its children in index order, depth first. Example: root 5
    ''' with children 9 and 12, then root 20, becomes 1, 2, 3 and 4. Autokitting appends its rows at
    ''' the end, so this runs after it.
    ''' </summary>
    Private Sub ConsolidateSaleIndexes()
        ' Fetch the list of ordered rows.

        Dim lstDispOrder As New List(Of dtSaleLinesRow)
        For Each drSaleLine As dtSaleLinesRow In (From item As Object In m_dtSaleLines.Rows
                                                  Select item1 = CType(item, dtSaleLinesRow)
                                                  Where item1.IsParentIndexNull
                                                  Order By item1.Index)
            lstDispOrder.Add(drSaleLine)
        Next

        Dim intIndex As Integer = 1


        For Each drSaleLine As dtSaleLinesRow In lstDispOrder
            If drSaleLine.Index <> intIndex Then
                ' The gap is opened before the move so the target index is free. Without it, two
                ' rows would share intIndex both in the table and in the stored sale lines.
                CreateSaleRowGap(intIndex, 1)
                ChangeSaleRowIndex(drSaleLine, intIndex)
            End If

            intIndex += 1
            ' The counter is passed by reference. The children take the numbers straight after
            ' their root, and the next root continues after the last child.
            ConsolidateSaleIndexesChildren(drSaleLine, intIndex)
        Next

    End Sub


    ''' <summary>
    ''' Gives the children of drSaleRowParent consecutive numbers from intCurrentIndex and recurses
    ''' into grandchildren. On return, intCurrentIndex holds the first number not yet used.
    ''' </summary>
    Private Sub ConsolidateSaleIndexesChildren(drSaleRowParent As dtSaleLinesRow, ByRef intCurrentIndex As Integer)

        ' * Fetch the children of the parent row, ordered by index.
        Dim lstDispOrder As New List(Of dtSaleLinesRow)
        For Each drSaleLine As dtSaleLinesRow In (From item As Object In m_dtSaleLines.Rows
                                                  Select item1 = CType(item, dtSaleLinesRow)
                                                  Where Not item1.IsParentIndexNull AndAlso item1.ParentIndex = drSaleRowParent.Index
                                                  Order By item1.Index)
            lstDispOrder.Add(drSaleLine)
        Next

        For Each drSaleLine As dtSaleLinesRow In lstDispOrder
            If drSaleLine.Index <> intCurrentIndex Then
                CreateSaleRowGap(intCurrentIndex, 1)
                ChangeSaleRowIndex(drSaleLine, intCurrentIndex)
            End If

            intCurrentIndex += 1
            ConsolidateSaleIndexesChildren(drSaleLine, intCurrentIndex)
        Next

    End Sub

    ''' <summary>
    ''' Renumbers one row in the table, in the stored sale line and in the messages to the other
    ''' displays, then re-points any child that referred to the old index. The stored line is found
    ''' by its old index, so intPreviousIndex must be read before Index is overwritten.
    ''' </summary>
    Private Sub ChangeSaleRowIndex(drSaleRow As dtSaleLinesRow, intNewIndex As Integer)

        Dim intPreviousIndex As Integer = drSaleRow.Index
        drSaleRow.Index = intNewIndex
        DbPcsSaleProduct.SetProductLineIndex(drSaleRow.SaleID, intPreviousIndex, drSaleRow.Index)
        ApplicationMessager.OnSaleItemUpdated(drSaleRow.SaleID, intPreviousIndex, drSaleRow.Index, drSaleRow.Barcode, drSaleRow.Description, drSaleRow.WeightBased, drSaleRow.Taxable, drSaleRow.Quantity, drSaleRow.Weight, drSaleRow.PricePerUnitIncTax, drSaleRow.TaxPerItem, drSaleRow.PriceTotal, drSaleRow.TaxTotal, drSaleRow.GrandTotal, drSaleRow.ManualWeight, drSaleRow.ManualPrice, drSaleRow.IsWeightCalculated, If(drSaleRow.IsNotesNull, String.Empty, drSaleRow.Notes), False, If(drSaleRow.IsParentIndexNull, CType(Nothing, Integer?), drSaleRow.ParentIndex), False)

        For Each drSaleRow2 As dtSaleLinesRow In m_dtSaleLines
            ' Children still hold the old index as ParentIndex. Updating it keeps them grouped
            ' under this row after the move.
            If Not drSaleRow2.IsParentIndexNull AndAlso drSaleRow2.ParentIndex = intPreviousIndex Then
                drSaleRow2.ParentIndex = intNewIndex
                DbPcsSaleProduct.SetSaleLineParentIndex(drSaleRow2.SaleID, drSaleRow2.Index, intNewIndex)

                ApplicationMessager.OnSaleItemUpdated(drSaleRow2.SaleID, drSaleRow2.Index, drSaleRow2.Index, drSaleRow2.Barcode, drSaleRow2.Description, drSaleRow2.WeightBased, drSaleRow2.Taxable, drSaleRow2.Quantity, drSaleRow2.Weight, drSaleRow2.PricePerUnitIncTax, drSaleRow2.TaxPerItem, drSaleRow2.PriceTotal, drSaleRow2.TaxTotal, drSaleRow2.GrandTotal, drSaleRow2.ManualWeight, drSaleRow2.ManualPrice, drSaleRow2.IsWeightCalculated, If(drSaleRow2.IsNotesNull, String.Empty, drSaleRow2.Notes), False, If(drSaleRow2.IsParentIndexNull, CType(Nothing, Integer?), drSaleRow2.ParentIndex), False)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Adds a kit row followed by one row per kit item, all or nothing. If the kit product or any
    ''' item's product is not active, nothing is added. The kit row carries PosKitCost and the item
    ''' rows carry 0, so the kit price is charged once.
    ''' </summary>
    Private Sub AddKit(pkPosKit As DbPcsPosKit, intInsertIndex As Integer?)
        ' *** AddKit ***
        ' * Adds the kit and its items to the sale
        ' *******************************************
        Dim lstProductKitItems As New List(Of Tuple(Of DbPcsPosKitItem, DbPcsProduct))
        Dim pProduct As DbPcsProduct

        Dim pProductStock As DbPcsProduct
        Dim lstProducts As List(Of DbPcsProduct)
        Dim lookupProducts As Lookup(Of String, DbPcsProduct)
        Dim blnFoundAll As Boolean
        Using objDBCon As New SqlClient.SqlConnection(g_strConnectionString)
            objDBCon.Open()
            lstProducts = DbPcsProduct.LoadAllActive(objDBCon)

            ' Products are matched by product code, and the first match is used.
            lookupProducts = lstProducts.ToLookup(Function(p) p.fldProductCode)
            blnFoundAll = True
            pProduct = lookupProducts(pkPosKit.ProductCode).FirstOrDefault

            If pProduct IsNot Nothing Then
                For Each dbPosKitItem As DbPcsPosKitItem In DbPcsPosKitItem.LoadByPosKitID(pkPosKit.PosKitID, objDBCon)
                    pProductStock = lookupProducts(dbPosKitItem.ProductCode).FirstOrDefault

                    If pProductStock IsNot Nothing Then
                        lstProductKitItems.Add(New Tuple(Of DbPcsPosKitItem, DbPcsProduct)(dbPosKitItem, pProductStock))
                    Else
                        blnFoundAll = False
                        Exit For
                    End If
                Next
            Else
                blnFoundAll = False
            End If
            objDBCon.Close()
        End Using

        ' * If all the important product are found then proceed
        If blnFoundAll Then

            ' *********************
            ' * Add a row for each product and its fixed quantity if it is not any lower than tolerance.
            ' *********************
            If intInsertIndex Is Nothing = False Then
                CreateSaleRowGap(intInsertIndex.Value, lstProductKitItems.Count + 1)
            End If

            ' Add a row for top level
            Dim drRowNewSaleParent = AddKitProduct(pProduct, pkPosKit, Nothing, intInsertIndex, pkPosKit.PosKitCost, True, Nothing, Nothing)

            For Each tplKit As Tuple(Of DbPcsPosKitItem, DbPcsProduct) In lstProductKitItems
                If intInsertIndex IsNot Nothing Then
                    ' Items take consecutive indexes straight after the kit row.
                    intInsertIndex += 1
                End If
                AddKitProduct(tplKit.Item2, pkPosKit, tplKit.Item1, intInsertIndex, 0D, False, drRowNewSaleParent.Index, Nothing)
            Next

        End If

        UpdateFormState()
    End Sub

    ''' <summary>
    ''' Returns Nothing when pProduct is Nothing. The count is the override if given, otherwise the
    ''' kit item quantity, otherwise 1. Kit rows are never weight-based, but the product's fixed
    ''' weight is still stored.
    ''' </summary>
    Private Function AddKitProduct(pProduct As DbPcsProduct, pkPosKit As DbPcsPosKit, pkiPosKitItem As DbPcsPosKitItem, intInsertIndex As Integer?, decPriceExTax As Decimal, blnNotify As Boolean, intParentIndex As Integer?, intCountOverride As Integer?) As dtSaleLinesRow
        ' *** AddKitProduct ***
        ' * Adds a kit or kit item row to the sale
        ' *******************************************

        Dim drRowNewSale As dtSaleLinesRow = Nothing
        If pProduct Is Nothing Then
            'failed
        Else


            ' *********************
            ' * Add the PosKit Product as a row line with ParentIndex Null
            ' *********************

            Dim intKitCount As Integer
            If intCountOverride.HasValue Then
                intKitCount = intCountOverride.Value
            ElseIf pkiPosKitItem IsNot Nothing Then
                intKitCount = pkiPosKitItem.PosKitItemQty
            Else
                intKitCount = 1
            End If

            Dim pgPricing As New Pricing(intKitCount, pProduct.fldProductFixWeight.Value, False, pProduct.fldProductTax)
            pgPricing.PricePerItemExTax = decPriceExTax

            ' * Insert this in sequence to the existing ocSaleLines
            drRowNewSale = SaleDisplayCreateRow(SaleID, intInsertIndex, pProduct.fldProductCode, pProduct.fldProductEANBarcode, pProduct.fldProductDescription, pgPricing, pProduct.fldProductValue.Value, False, False, pProduct.fldProductPrice, String.Empty, False, Nothing, intParentIndex, pkiPosKitItem, pkPosKit)

            ' * adding the item into the datarow
            SaleDisplayAddLine(drRowNewSale)
            UpdateSaleTotal()

            ApplicationMessager.OnSaleItemAdded(drRowNewSale.SaleID,
                                                drRowNewSale.Index,
                                                drRowNewSale.Barcode,
                                                drRowNewSale.Description,
                                                drRowNewSale.WeightBased,
                                                drRowNewSale.Taxable,
                                                drRowNewSale.Quantity,
                                                drRowNewSale.Weight,
                                                drRowNewSale.PricePerUnitIncTax,
                                                drRowNewSale.TaxPerItem,
                                                drRowNewSale.PriceTotal,
                                                drRowNewSale.TaxTotal,
                                                drRowNewSale.GrandTotal,
                                                drRowNewSale.ManualWeight,
                                                drRowNewSale.ManualPrice,
                                                drRowNewSale.IsWeightCalculated,
                                                If(drRowNewSale.IsNotesNull, String.Empty, drRowNewSale.Notes),
                                                blnNotify,
                                                If(drRowNewSale.IsParentIndexNull, CType(Nothing, Integer?), drRowNewSale.ParentIndex),
                                                False)

        End If

        Return drRowNewSale
    End Function

    ''' <summary>
    ''' Converts loose lines that match a kit into a kit row with item rows, then reduces or removes
    ''' the loose lines. Returns False without changing the sale when the kit product or any item's
    ''' product is not active. The new rows are appended, so callers renumber with
    ''' ConsolidateSaleIndexes afterwards.
    ''' </summary>
    Private Function ApplyAutoKit(ksmKit As KitSearchMatch) As Boolean
        ' * Are there products with existing Bar codes.
        ' * Looping though the lines of the Products what can be converted to Kits
        Dim lstProductKitItems As New List(Of Tuple(Of KitSearchMatchItem, DbPcsProduct))
        Dim dicQtyNeeded As New Dictionary(Of String, Integer)
        Dim dicQtyFound As New Dictionary(Of String, Integer)
        Dim lstSaleRows As New List(Of dtSaleLinesRow)
        Dim pKit As DbPcsProduct
        Dim pItem As DbPcsProduct
        Dim drSaleLine As dtSaleLinesRow
        Dim drKitSale As dtSaleLinesRow

        Dim lstProductsAll As List(Of DbPcsProduct)
        Using conMS As New SqlConnection(g_strConnectionString)
            conMS.Open()
            ' Load the products from the stock system.
            lstProductsAll = DbPcsProduct.LoadAllActive(conMS)

            ' * Can we find a product kit?
            ' * If it is found find the products that would go with the kit.
            ' * If all the products aren't present we don't have a match on our hands
            pKit = (From p As DbPcsProduct In lstProductsAll
                Where p.fldProductCode = ksmKit.ProductCode).FirstOrDefault

            ' ********************
            ' * Found a Matching Kit.
            ' * Fetch the products for those items in the kit exist 
            ' ********************
            If pKit IsNot Nothing Then

                For Each kiKitItem As KitSearchMatchItem In ksmKit.KitItems
                    pItem = (From p As DbPcsProduct In lstProductsAll
                                                           Where p.fldProductEANBarcode = kiKitItem.Barcode).FirstOrDefault
                    If pItem IsNot Nothing Then
                        ' * Has the product been in the items been found?
                        ' * Add details to the list of items.
                        lstProductKitItems.Add(New Tuple(Of KitSearchMatchItem, DbPcsProduct)(kiKitItem, pItem))
                    Else
                        ' * The prodduct was not found
                        ' * Abort autokit
                        Return False
                    End If
                Next
            Else
                ' * The Product was not found
                ' * Abort autokit
                Return False
            End If
            conMS.Close()
        End Using


        ' ********************
        ' * Do we have enough Items to make up the required parts?
        ' * Check if the product is taxable
        ' * Check The Price is good to go.
        ' * Add a row for each product and its fixed quantity if it is not any lower than tolerance.
        ' ********************

        ' * Load up the kit sale item
        ' Make a list of the amount Required.
        For Each kiKitItem As KitSearchMatchItem In ksmKit.KitItems
            If dicQtyNeeded.ContainsKey(kiKitItem.Barcode) Then
                ' Needs are summed per barcode across kit items and multiplied by the kit count.
                ' Example: an item quantity of 2 at a kit count of 3 needs 6.
                dicQtyNeeded(kiKitItem.Barcode) += (kiKitItem.Quantity * ksmKit.KitCount)
            Else
                dicQtyNeeded.Add(kiKitItem.Barcode, kiKitItem.Quantity * ksmKit.KitCount)
            End If
        Next

        ' * If there are not enough of the items needed then exit
        For Each kvpNeeded As KeyValuePair(Of String, Integer) In dicQtyNeeded
            ' A zero or negative need aborts the conversion before any row is touched.
            If kvpNeeded.Value <= 0 Then
                Return False
            End If
        Next

        For Each drSaleLine In Me.m_dtSaleLines.Rows
            If dicQtyNeeded.ContainsKey(drSaleLine.Barcode) Then
                ' * If the item is needed add it into the count
                If dicQtyFound.ContainsKey(drSaleLine.Barcode) Then
                    dicQtyFound(drSaleLine.Barcode) += drSaleLine.Quantity
                Else
                    dicQtyFound.Add(drSaleLine.Barcode, drSaleLine.Quantity)
                End If
            End If
        Next

        For Each kvpFound As KeyValuePair(Of String, Integer) In dicQtyFound
            If kvpFound.Value <= 0 Then
                Return False
            End If
        Next

        ' ********************
        ' * We have been successful. Execute the conversion
        ' * The products are found. The quantity is enough.
        ' * Add The Kit
        '********************
        drKitSale = Me.AddKitProduct(pKit, ksmKit.Kit, Nothing, Nothing, ksmKit.Price, False, Nothing, ksmKit.KitCount)

        ' * Add the products
        For Each tplKit As Tuple(Of KitSearchMatchItem, DbPcsProduct) In lstProductKitItems
            AddKitProduct(tplKit.Item2, ksmKit.Kit, tplKit.Item1.KitItem, Nothing, 0D, False, drKitSale.Index, Nothing)
        Next

        ' * Reduce the number of products in the sale by the appropriate amounts.
        For Each drSaleLine In Me.m_dtSaleLines.Rows
            ' Only root rows with a positive quantity are used up, in table order. Example: a need
            ' of 3 against rows of 2 and 5 removes the first row and leaves the second at 4.
            If drSaleLine.IsParentIndexNull AndAlso drSaleLine.Quantity > 0 Then
                If dicQtyNeeded.ContainsKey(drSaleLine.Barcode) AndAlso dicQtyNeeded(drSaleLine.Barcode) > 0 Then
                    Dim intRemove = Math.Min(drSaleLine.Quantity, dicQtyNeeded(drSaleLine.Barcode))
                    Dim intNewQty As Integer = drSaleLine.Quantity - intRemove
                    If intNewQty <= 0 Then
                        ' Rows used up completely are removed after the loop, because removing
                        ' rows while enumerating Rows would break the enumeration.
                        lstSaleRows.Add(drSaleLine)
                    Else
                        ChangeSaleLineAmount(drSaleLine, intNewQty)
                    End If
                    dicQtyNeeded(drSaleLine.Barcode) = dicQtyNeeded(drSaleLine.Barcode) - intRemove
                End If
            End If
        Next

        If lstSaleRows.Count > 0 Then
            For Each drSaleLine In lstSaleRows
                RemoveRow(drSaleLine)
            Next
        End If

        ' * Success!
        Return True

    End Function

    ''' <summary>
    ''' Swaps a kit item line for the chosen product and charges only any extra cost. The charge is
    ''' the chosen price minus the kit item's product price when the gap exceeds the tolerance, and
    ''' it is never below 0. Example with an item at 5.00 and tolerance 1.00: choosing 7.00 charges
    ''' 2.00, while choosing 5.80 or 3.00 charges 0.
    ''' </summary>
    Private Sub ChangeKitProduct(drSaleLine As dtSaleLinesRow, pProduct As DbPcsProduct, pkiPosKitItem As DbPcsPosKitItem)

        Using objDBCon As New SqlClient.SqlConnection(g_strConnectionString)
            objDBCon.Open()

            Dim pProductPosKitLine As DbPcsProduct = DbPcsProduct.LoadByProductCode(pkiPosKitItem.ProductCode, objDBCon)
            Dim decPosPrice As Decimal = pProductPosKitLine.fldProductPrice.Value
            Dim decKitPrice As Decimal = pProduct.fldProductPrice.Value
            Dim decPriceDirrence As Decimal

            ' * if the difference in price is more than the tolerance 
            ' * Then the kit is in trouble
            ' * But just log it and carry on unless the tolerance is less than zero
            If Math.Abs(decPosPrice - decKitPrice) > pkiPosKitItem.PosKitItemTolerance Then
                decPriceDirrence = Math.Max(decPosPrice, decKitPrice) - decPosPrice
            Else
                decPriceDirrence = 0
            End If

            Dim pgPricing As New Pricing(drSaleLine.Quantity, pProductPosKitLine.fldProductFixWeight.Value, pProductPosKitLine.fldProductWeightBase.Value, pProduct.fldProductTax)
            pgPricing.PricePerUnitExTax = decPriceDirrence

            drSaleLine.Barcode = pProduct.fldProductEANBarcode
            drSaleLine.Description = pProduct.fldProductDescription
            drSaleLine.WeightBased = pProduct.fldProductWeightBase.Value
            drSaleLine.Taxable = pProduct.fldProductTax.Value
            drSaleLine.Weight = pProduct.fldProductFixWeight.Value
            drSaleLine.PricePerItem = pgPricing.PricePerItemExTax
            drSaleLine.TaxPerItem = pgPricing.TaxPerItem
            drSaleLine.PriceTotal = pgPricing.PricePerItemExTax * drSaleLine.Quantity
            drSaleLine.TaxTotal = pgPricing.TaxPerItem * drSaleLine.Quantity
            drSaleLine.GrandTotal = RoundMoneyToWholeCents(pgPricing.PricePerLineIncTax)
            ' The unit price stored is the ex-tax difference, not the product's own price.
            drSaleLine.PricePerUnitIncTax = pgPricing.PricePerUnitExTax
            drSaleLine.OrigPricePerItem = pgPricing.PricePerItemExTax
            drSaleLine.AcceptChanges()

            Dim dbSaleProduct As DbPcsSaleProduct = DbPcsSaleProduct.LoadByID(drSaleLine.SaleID, drSaleLine.Index, objDBCon)

            dbSaleProduct.fldSaleProductCode = pProduct.fldProductEANBarcode
            dbSaleProduct.fldSaleProductDescription = pProduct.fldProductDescription
            dbSaleProduct.fldSaleProductWeightBased = pProduct.fldProductWeightBase
            dbSaleProduct.fldSaleProductQuantity = pgPricing.Quantity
            dbSaleProduct.fldSaleProductWeight = pgPricing.Weight
            dbSaleProduct.fldSaleProductPrice = drSaleLine.PriceTotal
            dbSaleProduct.fldSaleProductTax = drSaleLine.TaxTotal
            dbSaleProduct.fldSaleProductPricePerUnit = pgPricing.PricePerUnitIncTax
            dbSaleProduct.fldSaleProductManualPrice = drSaleLine.ManualPrice
            dbSaleProduct.fldSaleProductManualWeight = drSaleLine.ManualWeight
            dbSaleProduct.IsWeightCalculated = drSaleLine.IsWeightCalculated
            dbSaleProduct.Save(objDBCon)

            objDBCon.Close()
        End Using

        ApplicationMessager.OnSaleItemUpdated(drSaleLine.SaleID,
                                              drSaleLine.Index,
                                              drSaleLine.Index,
                                              drSaleLine.Barcode,
                                              drSaleLine.Description,
                                              drSaleLine.WeightBased,
                                              drSaleLine.Taxable,
                                              drSaleLine.Quantity,
                                              drSaleLine.Weight,
                                              drSaleLine.PricePerUnitIncTax,
                                              drSaleLine.TaxPerItem,
                                              drSaleLine.PriceTotal,
                                              drSaleLine.TaxTotal,
                                              drSaleLine.GrandTotal,
                                              drSaleLine.ManualWeight,
                                              drSaleLine.ManualPrice,
                                              drSaleLine.IsWeightCalculated,
                                              If(drSaleLine.IsNotesNull, String.Empty, drSaleLine.Notes),
                                             False,
                                              If(drSaleLine.IsParentIndexNull, CType(Nothing, Integer?), drSaleLine.ParentIndex),
                                              False)


    End Sub

    Private Delegate Sub DelegateScannerData(e As ScannerEventArgs)

End Class
