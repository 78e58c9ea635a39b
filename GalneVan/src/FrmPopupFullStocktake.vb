' Runs a stocktake screen where items are entered by scanner, by typing a code or through a search
' popup, and each accepted entry is saved at once as a DbPcsStockTake row for the chosen location
' and shown in the grid. On load, products are read into two in-memory lookups (by product code
' and by barcode) and locations into the combo box; picking a location or a date reloads that
' day's saved rows. Typed input flows through the TextChanged handlers into the m_ fields, and
' ValidateInputs enables or disables the add button from them. butAddEntry_Click or a scan passes
' those fields to AddStocktakeRecord, which compiles an EAN-128 barcode string and saves it. The
' m_blnIgnoreEvents flag lets code write the text boxes without the handlers re-parsing them.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports GalneVan.modPosEventArgs

Public Class frmPopupFullStocktake
    Private Class StocktakeEntry
        <[DisplayName]("Code")>
        Property ProductCode As String

        <[DisplayName]("Product")>
        Property Description As String

        <[DisplayName]("Qty")>
        Property Quantity As Integer

        <[DisplayName]("Weight")>
        Property Weight As Decimal

        <[DisplayName]("Serial")>
        Property Serial As String

        <Browsable(False)>
        Property ScannedBarcode As String

        <Browsable(False)>
        Property ConstructedBarcode As String

        <Browsable(False)>
        Property StocktakeRecord As DbPcsStockTake
    End Class

    ''' <summary>
    ''' Pairs a product with its additional-data row. PopulateLookups builds these only for products
    ''' that have a matching additional row, and the add paths read the traceable flag from
    ''' Additional.
    ''' </summary>
    Private Class Product
        Public ReadOnly Property Product As DbPcsProduct
        Public ReadOnly Property Additional As DbPcsProductAdditional

        Public Sub New(pProduct As DbPcsProduct, paAdditional As DbPcsProductAdditional)
            Product = pProduct
            Additional = paAdditional
        End Sub
    End Class


    Private m_blLocations As BindingList(Of DbPcsStockTakeLocation)
    Private m_blRecords As BindingList(Of StocktakeEntry)
    ''' <summary>
    ''' Keyed by fldProductCode. A Lookup's indexer returns an empty sequence for a missing key, so
    ''' FindProduct can probe with FirstOrDefault without checking keys first.
    ''' </summary>
    Private m_lProductsByProductCode As Lookup(Of String, Product)
    ''' <summary>
    ''' Keyed by each product's main EAN barcode text and by its alternate barcodes, with one
    ''' product per key because it is built from a dictionary.
    ''' </summary>
    Private m_lProductsByBarcode As Lookup(Of String, Product)


    ''' <summary>
    ''' WithEvents wires OnScanEvent to m_srScan_OnScanEvent. It is created at the end of Load and
    ''' disposed on Closed.
    ''' </summary>
    Private WithEvents m_srScan As ScanReceiver

    ''' <summary>
    ''' Set from the combo's selected value in the location and date handlers, and passed to every
    ''' saved record.
    ''' </summary>
    Private m_lngLocationID As Long
    ''' <summary>
    ''' Raw scanner text of a long scan, kept so the saved record stores what was actually scanned.
    ''' It is Nothing after ClearInputs or a short scan, and AddStocktakeRecord then falls back to
    ''' the constructed barcode.
    ''' </summary>
    Private m_strScannedBarcode As String
    Private m_eScannedBarcode As Valtatia.Barcoding.Parsing.EAN128
    Private m_pSelectedProduct As Product
    ''' <summary>
    ''' Current entry values, parsed from the text boxes or from a scan. Nothing means the box is
    ''' empty or does not parse, and a missing quantity keeps the add button disabled.
    ''' </summary>
    Private m_intQuantity As Integer?
    Private m_decWeight As Decimal?
    Private m_lngSerialNumber As Long?

    ''' <summary>
    ''' While True, the four TextChanged handlers skip re-parsing, so code can write the boxes from
    ''' the fields without the fields being overwritten. ValidateInputs still runs.
    ''' </summary>
    Private m_blnIgnoreEvents As Boolean


    ''' <summary>
    ''' Order matters: the lookups must exist before PopulateLocations, because binding the combo
    ''' can raise SelectedIndexChanged, which loads saved rows and resolves their products through
    ''' FindProduct. The scanner is enabled only after both loads succeed.
    ''' </summary>
    Private Sub frmPopupFullStocktake_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            g_objDisplayManager.CheckFormBounds(Me)

            ' Text boxes are enrolled in the order product code, quantity, weight, serial, and the
            ' product code box is made active so typing starts there.
            atmManager.EnrolledTextboxes.Add(txtProductCode)
            atmManager.EnrolledTextboxes.Add(txtQuantity)
            atmManager.EnrolledTextboxes.Add(txtWeight)
            atmManager.EnrolledTextboxes.Add(txtSerial)
            atmManager.ActiveTextbox = txtProductCode
            txtProductCode.Focus()

            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()

                PopulateLookups(scConnection)

                PopulateLocations(scConnection)

                scConnection.Close()
            End Using

            m_srScan = New ScanReceiver With {.Enabled = True}

        Catch ex As Exception
            ' Any load failure ends the form with Cancel, so the caller can tell the screen did
            ' not open normally.
            MessageBox.Show(Me, $"There was an error opening the stocktake screen.{vbCrLf}{vbCrLf}{ex.GetType().Name} - {ex.Message}", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

            DialogResult = DialogResult.Cancel
            Close()
        End Try
    End Sub

    Private Sub frmPopupFullStocktake_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' The guard lets Closed run even when Load failed before the scanner was created.
        If m_srScan IsNot Nothing Then
            m_srScan.Dispose()
            m_srScan = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Raised when the combo is bound and on every user pick. It rebuilds m_blRecords for the new
    ''' location and the picker's day. On failure the grid is unbound, inputs are cleared and add
    ''' stays disabled.
    ''' </summary>
    Private Sub cmbLocation_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLocation.SelectedIndexChanged
        Try
            m_lngLocationID = CLng(cmbLocation.SelectedValue)

            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()

                PopulateExistingRecords(scConnection)

                scConnection.Close()
            End Using
        Catch ex As Exception
            MessageBox.Show(Me, $"There was an error switching locations.{vbCrLf}{vbCrLf}{ex.GetType().Name} - {ex.Message}", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

            dgvData.DataSource = Nothing
            ClearInputs()
            ClearSelectedProduct()
            butAddEntry.Enabled = False
            atmManager.ActiveTextbox = txtProductCode
            cmbLocation.Focus()
        End Try
    End Sub

    ''' <summary>
    ''' Runs the same reload as a location change, for the newly chosen date.
    ''' </summary>
    Private Sub dtpStocktakeDate_ValueChanged(sender As Object, e As EventArgs) Handles dtpStocktakeDate.ValueChanged
        Try
            m_lngLocationID = CLng(cmbLocation.SelectedValue)

            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()

                PopulateExistingRecords(scConnection)

                scConnection.Close()
            End Using
        Catch ex As Exception
            MessageBox.Show(Me, $"There was an error switching dates.{vbCrLf}{vbCrLf}{ex.GetType().Name} - {ex.Message}", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

            dgvData.DataSource = Nothing
            ClearInputs()
            ClearSelectedProduct()
            butAddEntry.Enabled = False
            atmManager.ActiveTextbox = txtProductCode
            cmbLocation.Focus()
        End Try
    End Sub

    ''' <summary>
    ''' Only the product code box is intercepted. Enter resolves the text through FindProduct and,
    ''' when a product is found, rewrites the box with its product code, so a typed barcode becomes
    ''' the code. Otherwise the Enter is cancelled, so focus stays on the code box and a not-found
    ''' message is shown.
    ''' </summary>
    Private Sub atmManager_BeforeEnterKey(sender As Object, e As ActiveTextboxManagerCancellableEventArgs) Handles atmManager.BeforeEnterKey
        Try
            If atmManager.ActiveTextbox Is txtProductCode Then
                m_pSelectedProduct = FindProduct(txtProductCode.Text)

                If m_pSelectedProduct IsNot Nothing Then
                    ' Writing Text here fires txtProductCode_TextChanged, which looks up the new
                    ' code again and finds the same product through the code lookup.
                    txtProductCode.Text = If(m_pSelectedProduct.Product.fldProductCode, String.Empty)
                    txtProductDescription.Text = If(m_pSelectedProduct?.Product.fldProductDescription, String.Empty)

                    ValidateInputs()

                Else
                    atmManager.ActiveTextbox = txtProductCode
                    txtProductCode.Focus()
                    txtProductCode.SelectAll()
                    AppSound.EmitProductNotFound()
                    lblStatus.Text = "Product not found"
                    lblStatus.ForeColor = Color.Red
                    lblStatus.Visible = True

                    e.Cancel = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, $"There was an error adding this stocktake entry. Displayed data may no longer match actual stocktake data. Close and re-open the stocktake screen.{vbCrLf}{vbCrLf}{ex.GetType().Name} - {ex.Message}", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' When the manager reports the end of its Enter chain, the entry is added just as if the add
    ''' button had been pressed.
    ''' </summary>
    Private Sub atmManager_EnterChainEndReached(sender As Object, e As EventArgs) Handles atmManager.EnterChainEndReached
        butAddEntry.PerformClick()
    End Sub

    Private Sub dgvData_SelectionChanged(sender As Object, e As EventArgs) Handles dgvData.SelectionChanged
        butDeleteEntry.Enabled = dgvData.SelectedRows.Count > 0
    End Sub

    ''' <summary>
    ''' The search popup returns a product code, which is resolved again through FindProduct so the
    ''' form holds the Product pair. Events are suppressed while the boxes are written, so the
    ''' handler does not repeat the lookup, and focus then moves to quantity.
    ''' </summary>
    Private Sub butSelectProduct_Click(sender As Object, e As EventArgs) Handles butSelectProduct.Click
        Try
            Using popupProduct As New frmPopupProductSearch()
                If popupProduct.ShowDialog(g_objDisplayManager.PrimaryForm) = DialogResult.OK Then
                    m_pSelectedProduct = FindProduct(popupProduct.SelectedProduct.ProductCode)

                    m_blnIgnoreEvents = True
                    txtProductCode.Text = If(m_pSelectedProduct?.Product.fldProductCode, String.Empty)
                    txtProductDescription.Text = If(m_pSelectedProduct?.Product.fldProductDescription, String.Empty)
                    m_blnIgnoreEvents = False

                    ValidateInputs()


                    If m_pSelectedProduct IsNot Nothing Then
                        atmManager.ActiveTextbox = txtQuantity
                        txtQuantity.Focus()
                        txtQuantity.SelectAll()
                        lblStatus.Visible = False


                    Else
                        AppSound.EmitProductNotFound()
                        lblStatus.Text = "Product not found"
                        lblStatus.ForeColor = Color.Red
                        lblStatus.Visible = True
                    End If
                End If
            End Using
        Catch ex As Exception
            MessageBox.Show(Me, $"There was an error selecting a stocktake product. Please try again.{vbCrLf}{vbCrLf}{ex.GetType().Name} - {ex.Message}", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

            ClearInputs()
            ClearSelectedProduct()
            butAddEntry.Enabled = False
            atmManager.ActiveTextbox = txtProductCode
            txtProductCode.Focus()
            txtProductCode.SelectAll()
        End Try
    End Sub

    ''' <summary>
    ''' Handles both TextChanged and LostFocus, so leaving the box re-resolves the text even when it
    ''' did not change. Text that is not found clears m_pSelectedProduct, which disables add.
    ''' </summary>
    Private Sub txtProductCode_TextChanged(sender As Object, e As EventArgs) Handles txtProductCode.TextChanged, txtProductCode.LostFocus
        If Not m_blnIgnoreEvents Then
            m_pSelectedProduct = FindProduct(txtProductCode.Text)
        End If

        ValidateInputs()
    End Sub

    ''' <summary>
    ''' Empty or non-numeric quantity becomes Nothing and disables add. For example, "3" gives 3,
    ''' while "3.5" gives Nothing because Integer.TryParse rejects it.
    ''' </summary>
    Private Sub txtQuantity_TextChanged(sender As Object, e As EventArgs) Handles txtQuantity.TextChanged, txtQuantity.LostFocus
        If Not m_blnIgnoreEvents Then
            m_intQuantity = ParseInt(txtQuantity.Text)
        End If

        ValidateInputs()
    End Sub

    ''' <summary>
    ''' Weight is optional and does not affect whether add is enabled. Text that fails
    ''' Decimal.TryParse is kept as Nothing.
    ''' </summary>
    Private Sub txtWeight_TextChanged(sender As Object, e As EventArgs) Handles txtWeight.TextChanged, txtWeight.LostFocus
        If Not m_blnIgnoreEvents Then
            m_decWeight = ParseDec(txtWeight.Text)
        End If

        ValidateInputs()
    End Sub

    ''' <summary>
    ''' Text that does not parse as a Long counts as no serial, which blocks adding a traceable
    ''' product.
    ''' </summary>
    Private Sub txtSerial_TextChanged(sender As Object, e As EventArgs) Handles txtSerial.TextChanged, txtSerial.LostFocus
        If Not m_blnIgnoreEvents Then
            m_lngSerialNumber = ParseLong(txtSerial.Text)
        End If

        ValidateInputs()
    End Sub

    ''' <summary>
    ''' Shares its decision flow with the scan handler. A traceable product without a serial is
    ''' refused and focus moves to the serial box. A traceable product with a serial is saved as one
    ''' record carrying the entered quantity. Anything else is split into one record per unit.
    ''' </summary>
    Private Sub butAddEntry_Click(sender As Object, e As EventArgs) Handles butAddEntry.Click
        Try
            If m_pSelectedProduct IsNot Nothing Then
                ' Scanned product must be traceable and don't have a selected serial: valid entry case is either
                ' 1. Product was not scanned (only search); or
                ' 2. Product was scanned with a serial; or
                ' 3. Product is not traceable.
                If Equals(m_pSelectedProduct.Additional.ProductTraceble, True) AndAlso Not m_lngSerialNumber.HasValue Then
                    ' The boxes are rewritten from the fields with events suppressed before the
                    ' early exit, and the quantity box shows 1 when no quantity was entered.
                    m_blnIgnoreEvents = True
                    txtWeight.Text = If(m_decWeight?.ToString(), String.Empty)
                    txtQuantity.Text = If(m_intQuantity?.ToString(), "1")
                    txtSerial.Text = If(m_lngSerialNumber?.ToString(), String.Empty)
                    m_blnIgnoreEvents = False

                    atmManager.ActiveTextbox = txtSerial
                    txtSerial.Focus()
                    txtSerial.SelectAll()
                    AppSound.EmitProductNotFound()
                    lblStatus.Text = "Traceable product; serial number required"
                    lblStatus.ForeColor = Color.Red
                    lblStatus.Visible = True

                    Exit Sub
                End If

                ' If product is traceable; add record with constructed barcode.
                If Equals(m_pSelectedProduct.Additional.ProductTraceble, True) Then
                    ' One record carries the whole quantity and weight, with the serial as typed
                    ' or scanned.
                    AddStocktakeRecord(m_lngLocationID, m_strScannedBarcode, m_pSelectedProduct, m_intQuantity, m_decWeight, m_lngSerialNumber?.ToString())
                Else
                    ' If product is not traceable, add quantity # of entries.
                    ' If product quantity isn't specified, add one entry.
                    Dim decWeightPerUnit = m_decWeight.GetValueOrDefault() / CDec(m_intQuantity.GetValueOrDefault(1))
                    ' Each unit gets its own serial: the given serial, or a timestamp from the
                    ' current time, with the unit number appended. For example, quantity 3, weight
                    ' 10.5 and serial 77 give three records of quantity 1, weight 3.5 and serials
                    ' 771, 772 and 773.
                    Dim strSerial = If(m_lngSerialNumber?.ToString(),
                                       DateTime.Now.ToString("yyddMMHHmmssfffff"))

                    ' A missing quantity counts as 1, so one record is added.
                    For i As Integer = 1 To m_intQuantity.GetValueOrDefault(1)
                        AddStocktakeRecord(m_lngLocationID, m_strScannedBarcode, m_pSelectedProduct, 1, decWeightPerUnit, strSerial & i)
                    Next
                End If

                ClearInputs()
                atmManager.ActiveTextbox = txtQuantity
                txtQuantity.Focus()
                txtQuantity.SelectAll()
                AppSound.EmitItemAdded()
                lblStatus.Text = "Product added to stocktake"
                lblStatus.ForeColor = Color.Green
                lblStatus.Visible = True

            Else
                ' No product is selected, so everything is cleared, including the selection, and
                ' focus returns to the code box.
                ClearInputs()
                ClearSelectedProduct()
                atmManager.ActiveTextbox = txtProductCode
                txtProductCode.Focus()
                txtProductCode.SelectAll()
                AppSound.EmitProductNotFound()
                lblStatus.Text = "Product not found"
                lblStatus.ForeColor = Color.Red
                lblStatus.Visible = True
            End If

            ' After a successful add, ClearInputs has reset quantity to 1 and left the product
            ' selected, so this re-enables add for a repeat count of the same product.
            ValidateInputs()
        Catch ex As Exception
            ' Records saved before an exception stay in the database and in the grid, which is why
            ' the message warns that displayed data may not match.
            MessageBox.Show(Me, $"There was an error adding this stocktake entry. Displayed data may no longer match actual stocktake data. Close and re-open the stocktake screen.{vbCrLf}{vbCrLf}{ex.GetType().Name} - {ex.Message}", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' A scan is added immediately, without pressing add, following the same traceable and serial
    ''' rules as butAddEntry_Click.
    ''' </summary>
    Private Sub m_srScan_OnScanEvent(sender As Object, e As ScannerEventArgs) Handles m_srScan.OnScanEvent
        Try
            ' Text longer than 14 characters is parsed as an EAN-128 string and the product is
            ' resolved from its GTIN. Text of 14 characters or fewer is treated as a plain code or
            ' barcode; for example, a 13-digit EAN goes straight to FindProduct.
            If e.ScannerData.Length > 14 Then
                m_strScannedBarcode = e.ScannerData
                m_eScannedBarcode = New Valtatia.Barcoding.Parsing.EAN128(e.ScannerData, False)

                If Not String.IsNullOrEmpty(m_eScannedBarcode.GTIN) Then
                    m_pSelectedProduct = FindProduct(m_eScannedBarcode.GTIN)

                    txtProductCode.Text = m_pSelectedProduct?.Product.fldProductCode

                Else
                    m_pSelectedProduct = Nothing
                    txtProductCode.Text = String.Empty
                End If

            Else
                m_strScannedBarcode = Nothing
                ' A short scan is stored as no scanned barcode, so the saved record keeps the
                ' constructed barcode instead.
                m_pSelectedProduct = FindProduct(e.ScannerData)
            End If

            txtProductCode.Text = If(m_pSelectedProduct?.Product.fldProductCode, String.Empty)
            txtProductDescription.Text = If(m_pSelectedProduct?.Product.fldProductDescription, String.Empty)

            ' Quantity, weight and serial come only from the parsed barcode; when it has none, the
            ' fields become Nothing. Each box write here fires its TextChanged handler, which
            ' re-parses the box into the field.
            m_intQuantity = m_eScannedBarcode?.Quantity
            txtQuantity.Text = If(m_intQuantity?.ToString(), "1")

            m_decWeight = m_eScannedBarcode?.NetWeight
            txtWeight.Text = If(m_decWeight?.ToString(), String.Empty)

            ' ParseLong turns a missing or non-numeric serial into Nothing. For a traceable
            ' product, that stops the auto-add and asks for a serial.
            m_lngSerialNumber = ParseLong(m_eScannedBarcode?.SerialNo)
            txtSerial.Text = If(m_lngSerialNumber?.ToString(), String.Empty)

            ' Scanned product must be traceable and don't have a selected serial: valid entry case is either
            ' 1. Product was not scanned (only search); or
            ' 2. Product was scanned with a serial; or
            ' 3. Product is not traceable.
            If m_pSelectedProduct IsNot Nothing Then
                If Equals(m_pSelectedProduct.Additional.ProductTraceble, True) AndAlso Not m_lngSerialNumber.HasValue Then
                    m_blnIgnoreEvents = True
                    txtWeight.Text = If(m_decWeight?.ToString(), String.Empty)
                    txtQuantity.Text = If(m_intQuantity?.ToString(), "1")
                    txtSerial.Text = If(m_lngSerialNumber?.ToString(), String.Empty)
                    m_blnIgnoreEvents = False

                    atmManager.ActiveTextbox = txtSerial
                    txtSerial.Focus()
                    txtSerial.SelectAll()
                    AppSound.EmitProductNotFound()
                    lblStatus.Text = "Traceable product; serial number required"
                    lblStatus.ForeColor = Color.Red
                    lblStatus.Visible = True

                    Exit Sub
                End If


                ' If product is traceable; add record with constructed barcode.
                If Equals(m_pSelectedProduct.Additional.ProductTraceble, True) Then
                    AddStocktakeRecord(m_lngLocationID, m_strScannedBarcode, m_pSelectedProduct, m_intQuantity, m_decWeight, m_lngSerialNumber?.ToString())
                Else
                    ' If product is not traceable, add quantity # of entries.
                    ' If product quantity isn't specified, add one entry.
                    Dim decWeightPerUnit = m_decWeight.GetValueOrDefault() / CDec(m_intQuantity.GetValueOrDefault(1))
                    ' Uses the same per-unit split and serial numbering as butAddEntry_Click.
                    Dim strSerial = If(m_lngSerialNumber?.ToString(),
                                       DateTime.Now.ToString("yyddMMHHmmssfffff"))

                    For i As Integer = 1 To m_intQuantity.GetValueOrDefault(1)
                        AddStocktakeRecord(m_lngLocationID, m_strScannedBarcode, m_pSelectedProduct, 1, decWeightPerUnit, strSerial & i)
                    Next
                End If

                ClearInputs()
                atmManager.ActiveTextbox = txtQuantity
                txtQuantity.Focus()
                txtQuantity.SelectAll()
                AppSound.EmitItemAdded()
                lblStatus.Text = "Product added to stocktake"
                lblStatus.ForeColor = Color.Green
                lblStatus.Visible = True

            Else
                ClearInputs()
                ClearSelectedProduct()
                atmManager.ActiveTextbox = txtProductCode
                txtProductCode.Focus()
                txtProductCode.SelectAll()
                AppSound.EmitProductNotFound()
                lblStatus.Text = "Product not found"
                lblStatus.ForeColor = Color.Red
                lblStatus.Visible = True
            End If

            ValidateInputs()
        Catch ex As Exception
            ' Inputs and selection are cleared, so a failed scan leaves nothing half-entered.
            MessageBox.Show(Me, $"There was an error processing this scan.{vbCrLf}{vbCrLf}{ex.GetType().Name} - {ex.Message}", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

            ClearInputs()
            ClearSelectedProduct()
            butAddEntry.Enabled = False
            atmManager.ActiveTextbox = txtProductCode
            txtProductCode.Focus()
            txtProductCode.SelectAll()
        End Try
    End Sub

    Private Sub butClose_Click(sender As Object, e As EventArgs) Handles butClose.Click
        DialogResult = DialogResult.OK
        Close()
    End Sub

    ''' <summary>
    ''' Rows are deleted from the database first and removed from m_blRecords only after the loop,
    ''' because removing bound items while iterating SelectedRows would change that collection. If a
    ''' Delete fails midway, rows already deleted stay in the grid, which the error message warns
    ''' about.
    ''' </summary>
    Private Sub butDeleteEntry_Click(sender As Object, e As EventArgs) Handles butDeleteEntry.Click
        Try
            Dim lEntriesToDelete As New List(Of StocktakeEntry)
            Dim seDeletedEntry As StocktakeEntry

            If dgvData.SelectedRows.Count > 0 AndAlso
                    MessageBox.Show(Me, $"Are you sure you want to delete {dgvData.SelectedRows.Count} stocktake item(s)?{vbCrLf}{vbCrLf}This action cannot be undone.", "Delete Entry",
                                    MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    For Each r As DataGridViewRow In dgvData.SelectedRows
                        ' Rows not bound to a StocktakeEntry are skipped.
                        seDeletedEntry = TryCast(r.DataBoundItem, StocktakeEntry)

                        If seDeletedEntry IsNot Nothing Then
                            seDeletedEntry.StocktakeRecord.Delete(scConnection, Nothing)
                            lEntriesToDelete.Add(seDeletedEntry)
                        End If
                    Next

                    scConnection.Close()
                End Using

                For Each seEntry In lEntriesToDelete
                    m_blRecords.Remove(seEntry)
                Next

                lblStatus.Text = "Product deleted from stocktake"
                lblStatus.ForeColor = Color.Green
                lblStatus.Visible = True

                ClearInputs()
                butAddEntry.Enabled = False
                atmManager.ActiveTextbox = txtProductCode
                txtProductCode.Focus()
                txtProductCode.SelectAll()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, $"There was an error deleting stocktake entries. Displayed data may no longer match actual stocktake data. Close and re-open the stocktake screen.{vbCrLf}{vbCrLf}{ex.GetType().Name} - {ex.Message}", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' Builds the barcode from the product's GTIN and the given values, creates the stocktake row,
    ''' and saves it on its own connection. Only after the save is the entry added to the grid, so a
    ''' failed save throws to the caller with nothing shown. The grid then scrolls to and selects
    ''' the new last row.
    ''' </summary>
    Private Sub AddStocktakeRecord(lngLocationID As Long, strScannedBarcode As String, pProduct As Product, intQuantity As Integer?, decWeight As Decimal?, strSerial As String)
        Dim dEan128 As New Valtatia.Barcoding.Parsing.EAN128()
        dEan128.GTIN = ProductToGTIN(pProduct)
        dEan128.Quantity = intQuantity
        dEan128.NetWeight = decWeight
        dEan128.SerialNo = strSerial
        Dim strBarcode = dEan128.Compile()

        ' Fixed values fill the other columns and quantity defaults to 1. fldStockTakeDate is the
        ' current time, whatever date the picker shows.
        Dim bsData As New DbPcsStockTake() With {
            .fldStockTakeProductDescription = String.Empty,
            .fldStockTakeProductPackage = String.Empty,
            .fldStockTakeProductWeight = 1,
            .fldStockTakeProductQty = intQuantity.GetValueOrDefault(1),
            .fldStockTakeProductCode = String.Empty,
            .fldStockTakeProductBarCode = strBarcode,
            .fldStockTakeGrade = String.Empty,
            .fldStockTakeBBD = DateTime.Now,
            .fldStockTakeEAN = 1,
            .fldStockTakeProductPrice = Nothing,
            .fldStockTakeProductType = Nothing,
            .fldStockTakeProductWeightCurrent = Nothing,
            .fldStockTakeProductQtyCurrent = Nothing,
            .fldStockTakeProductSpecie = Nothing,
            .fldStockTakeDate = DateTime.Now,
            .fldStockTakeSerial = Nothing,
            .fldStockTakeLocationID = lngLocationID,
            .StockTakeScannedCode = If(strScannedBarcode, strBarcode)
        }

        Dim seEntry As New StocktakeEntry()
        seEntry.ProductCode = If(pProduct.Product.fldProductCode, "?")
        seEntry.Description = If(pProduct.Product.fldProductDescription, "?")
        seEntry.Quantity = intQuantity.GetValueOrDefault(1)
        seEntry.Weight = decWeight.GetValueOrDefault() ' NOTE: Unit price is stored as the weight.
        seEntry.Serial = dEan128.SerialNo
        seEntry.ScannedBarcode = If(strScannedBarcode, strBarcode)
        seEntry.ConstructedBarcode = strBarcode
        seEntry.StocktakeRecord = bsData

        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()

            bsData.Save(scConnection, Nothing)

            scConnection.Close()
        End Using

        m_blRecords.Add(seEntry)

        If dgvData.RowCount > 0 Then
            dgvData.FirstDisplayedScrollingRowIndex = dgvData.RowCount - 1
            dgvData.Rows(dgvData.RowCount - 1).Selected = True
        End If
    End Sub


    ''' <summary>
    ''' Resets the per-entry values to quantity 1 and empty weight and serial, but keeps the
    ''' selected product so the same product can be counted again. Events are suppressed so the box
    ''' writes do not re-parse, and add stays disabled until ValidateInputs runs.
    ''' </summary>
    Private Sub ClearInputs()
        m_blnIgnoreEvents = True

        m_strScannedBarcode = Nothing
        m_eScannedBarcode = Nothing
        m_intQuantity = 1
        m_decWeight = Nothing
        m_lngSerialNumber = Nothing

        txtQuantity.Text = If(m_intQuantity?.ToString(), "1")
        txtWeight.Text = If(m_decWeight?.ToString(), String.Empty)
        txtSerial.Text = If(m_lngSerialNumber?.ToString(), String.Empty)

        m_blnIgnoreEvents = False
        butAddEntry.Enabled = False
    End Sub

    ''' <summary>
    ''' Clears the product separately from ClearInputs; callers that want a full reset call both.
    ''' </summary>
    Private Sub ClearSelectedProduct()
        m_blnIgnoreEvents = True

        m_pSelectedProduct = Nothing
        txtProductCode.Text = String.Empty
        txtProductDescription.Text = String.Empty

        m_blnIgnoreEvents = False
        butAddEntry.Enabled = False
    End Sub

    ''' <summary>
    ''' Builds a 14-digit GTIN: "9", then the product's EAN barcode left-padded with zeros to 12
    ''' digits, then a check digit. For example, barcode 42 gives 9000000000042, with S1 = 2 + 9 =
    ''' 11, S2 = 4 and R1 = 37, so the check digit is 3 and the result is 90000000000423.
    ''' Integer.Parse throws on any non-digit character.
    ''' </summary>
    Private Function ProductToGTIN(pProduct As Product) As String
        Dim strBarcode As String = "9" & pProduct.Product.fldProductEANBarcode.ToString().PadLeft(12, "0"c)

        ' Running total is iterated backwards: S1 is the sum of every second digit starting from the last one.
        ' S2 is the sum of the remaining digits. R1 is S1 * 3 + S2.
        ' The check digit is found by subtracting the remainder (R1 mod 10) from the next higher multiple of 10.
        Dim S1 As Integer = 0
        For i As Integer = strBarcode.Length - 1 To 0 Step -2
            S1 += Integer.Parse(strBarcode(i))
        Next

        Dim S2 As Integer = 0
        For i As Integer = strBarcode.Length - 2 To 0 Step -2
            S2 += Integer.Parse(strBarcode(i))
        Next

        Dim R1 = S1 * 3 + S2

        ' The second Mod maps a remainder of 0 to check digit 0 rather than 10. For example, R1 =
        ' 40 gives 10 - 0 = 10, which becomes 0.
        Dim CheckDigit = 10 - (R1 Mod 10)
        CheckDigit = CheckDigit Mod 10

        Return $"{strBarcode}{CheckDigit}"
    End Function

    ''' <summary>
    ''' Add is enabled only with a resolved product and a parsed quantity; weight and serial are
    ''' checked only when adding.
    ''' </summary>
    Private Sub ValidateInputs()
        butAddEntry.Enabled = True

        If m_pSelectedProduct Is Nothing Then
            butAddEntry.Enabled = False
        End If

        If Not m_intQuantity.HasValue Then
            butAddEntry.Enabled = False
        End If
    End Sub


    ''' <summary>
    ''' Tries the product code first, then the barcode lookup with the text as given, then variants
    ''' chosen by length. A 14-character value is tried without its first character and then as its
    ''' middle 12 characters. That matches a ProductToGTIN result when the stored barcode text is 12
    ''' digits long. A 13-character value also tries its first 12 characters, and a 12-character
    ''' value tries a leading 0. The result is Nothing when every lookup misses.
    ''' </summary>
    Private Function FindProduct(strBarcode As String) As Product
        Dim pProduct = m_lProductsByProductCode(strBarcode).FirstOrDefault()

        If pProduct Is Nothing Then
            pProduct = m_lProductsByBarcode(strBarcode).FirstOrDefault()
        End If

        If pProduct Is Nothing AndAlso strBarcode.Length = 14 Then
            pProduct = m_lProductsByBarcode(strBarcode.Substring(1)).FirstOrDefault()
        End If

        If pProduct Is Nothing AndAlso strBarcode.Length = 14 Then
            pProduct = m_lProductsByBarcode(strBarcode.Substring(1, 12)).FirstOrDefault()
        End If

        If pProduct Is Nothing AndAlso strBarcode.Length = 13 Then
            pProduct = m_lProductsByBarcode(strBarcode).FirstOrDefault()
        End If

        If pProduct Is Nothing AndAlso strBarcode.Length = 13 Then
            pProduct = m_lProductsByBarcode(strBarcode.Substring(0, 12)).FirstOrDefault()
        End If

        If pProduct Is Nothing AndAlso strBarcode.Length = 12 Then
            pProduct = m_lProductsByBarcode("0" & strBarcode).FirstOrDefault()
        End If

        Return pProduct
    End Function


    ''' <summary>
    ''' Returns Nothing instead of throwing for empty, null or invalid text; the same applies to
    ''' ParseLong and ParseDec.
    ''' </summary>
    Private Function ParseInt(strValue As String) As Integer?
        Dim i As Integer

        Return If(Integer.TryParse(strValue, i), New Integer?(i), Nothing)
    End Function

    Private Function ParseLong(strValue As String) As Long?
        Dim l As Long

        Return If(Long.TryParse(strValue, l), New Long?(l), Nothing)
    End Function

    Private Function ParseDec(strValue As String) As Decimal?
        Dim d As Decimal

        Return If(Decimal.TryParse(strValue, d), New Decimal?(d), Nothing)
    End Function


    ''' <summary>
    ''' The inner join drops products that have no additional row. Main barcodes go into the
    ''' dictionary first and alternates second, so an alternate barcode equal to another product's
    ''' main barcode points to the alternate's product. Alternates whose product code is not in the
    ''' joined list are ignored.
    ''' </summary>
    Private Sub PopulateLookups(scConnection As SqlConnection)
        Dim pProducts = DbPcsProduct.LoadAll(scConnection, Nothing)
        Dim paAdditional = DbPcsProductAdditional.LoadAll(scConnection, Nothing)
        Dim pbBarcodes = DbPcsProductBarcode.LoadAll(scConnection, Nothing)

        Dim pJoinedProduct = (From p In pProducts Join a In paAdditional On p.fldProductCode Equals a.ProductCode
                             Select New Product(p, a)).ToList()

        ' The CType works because Enumerable.ToLookup returns a Lookup instance.
        m_lProductsByProductCode = CType(pJoinedProduct.ToLookup(Function(p) p.Product.fldProductCode), Lookup(Of String, Product))

        ' NOTE: using a dictionary here to overwrite duplicate entries. Any duplicates will resolve to the last item added.
        Dim dAllBarcodes As New Dictionary(Of String, Product)
        For Each p In pJoinedProduct
            dAllBarcodes(p.Product.fldProductEANBarcode.ToString()) = p
        Next

        Dim pProduct As Product
        For Each pB In pbBarcodes
            pProduct = m_lProductsByProductCode(pB.fldProductCode).FirstOrDefault()
            If pProduct IsNot Nothing Then dAllBarcodes(pB.fldProductAltBarcodes.ToString()) = pProduct
        Next

        m_lProductsByBarcode = CType(dAllBarcodes.ToLookup(Function(p) p.Key, Function(p) p.Value), Lookup(Of String, Product))
    End Sub

    ''' <summary>
    ''' Setting DataSource can select the first item and raise SelectedIndexChanged; the explicit
    ''' selection covers the case where it did not. With no locations, nothing is selected.
    ''' </summary>
    Private Sub PopulateLocations(scConnection As SqlConnection)
        m_blLocations = New BindingList(Of DbPcsStockTakeLocation)(DbPcsStockTakeLocation.LoadAll(scConnection, Nothing))

        cmbLocation.ValueMember = NameOf(DbPcsStockTakeLocation.fldStockTakeLocationID)
        cmbLocation.DisplayMember = NameOf(DbPcsStockTakeLocation.fldStockTakeLocationDescription)
        cmbLocation.DataSource = m_blLocations

        If cmbLocation.SelectedIndex < 0 AndAlso cmbLocation.Items.Count > 0 Then cmbLocation.SelectedIndex = 0
    End Sub


    ''' <summary>
    ''' Reads the location straight from the combo (-1 when nothing is selected) and the picker's
    ''' day. It replaces m_blRecords with a new list, rebinds the grid and scrolls to the last row.
    ''' </summary>
    Private Sub PopulateExistingRecords(scConnection As SqlConnection)
        m_blRecords = New BindingList(Of StocktakeEntry)(LoadExistingStocktakeEntries(scConnection, CLng(If(cmbLocation.SelectedValue, -1)), dtpStocktakeDate.Value.Date))
        dgvData.DataSource = m_blRecords

        If dgvData.RowCount > 0 Then
            dgvData.FirstDisplayedScrollingRowIndex = dgvData.RowCount - 1
            dgvData.Rows(dgvData.RowCount - 1).Selected = True
        End If
    End Sub

    ''' <summary>
    ''' Loads rows for the picker's day up to the next day, then parses each stored constructed
    ''' barcode to find the product and recover quantity, weight and serial. Rows with no barcode, a
    ''' barcode that fails to parse or a GTIN that FindProduct cannot resolve are silently left out,
    ''' so the grid can show fewer rows than exist.
    ''' </summary>
    Private Function LoadExistingStocktakeEntries(scConnection As SqlConnection, lngLocationID As Long, dtStocktakeDate As Date) As List(Of StocktakeEntry)
        Dim lEntries As New List(Of StocktakeEntry)
        Dim seEntry As StocktakeEntry
        Dim pProduct As Product

        For Each bsData In DbPcsStockTake.LoadAllByLocationDate(lngLocationID, dtStocktakeDate, dtStocktakeDate.AddDays(1), scConnection, Nothing)
            seEntry = New StocktakeEntry()

            If Not String.IsNullOrEmpty(bsData.fldStockTakeProductBarCode) Then
                Try
                    Dim dEan128 As New Valtatia.Barcoding.Parsing.EAN128(bsData.fldStockTakeProductBarCode, False)
                    pProduct = FindProduct(dEan128.GTIN)

                    If pProduct IsNot Nothing Then
                        seEntry = New StocktakeEntry
                        seEntry.StocktakeRecord = bsData
                        seEntry.ProductCode = If(pProduct.Product.fldProductCode, "?")
                        seEntry.Description = If(pProduct.Product.fldProductDescription, "?")
                        ' Display values come from the stored barcode, not from
                        ' fldStockTakeProductQty.
                        seEntry.Quantity = dEan128.Quantity.GetValueOrDefault(1)
                        seEntry.Weight = dEan128.NetWeight.GetValueOrDefault() ' NOTE: Unit price is stored as the weight.
                        seEntry.Serial = dEan128.SerialNo
                        seEntry.ScannedBarcode = bsData.StockTakeScannedCode
                        seEntry.ConstructedBarcode = bsData.fldStockTakeProductBarCode

                        lEntries.Add(seEntry)
                    End If

                Catch ex As Exception

                End Try
            End If
        Next

        Return lEntries
    End Function
End Class
