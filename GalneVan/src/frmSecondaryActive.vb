''' <summary>
''' A secondary display for one sale. On load it reads the sale's items from the database into a
''' local sale-lines table that it shares with sdmSale. After that it keeps the table in step with
''' the SaleItemAdded, SaleItemUpdated and SaleItemRemoved events raised through
''' ApplicationMessager. Each change goes through AddItem, UpdateItem or RemoveItem, which build the
''' display description and edit a row, and then through UpdateDisplay, which recomputes the
''' subtotal and the labels for sdmSale's selected root row. Child rows point at a parent by holding
''' the parent's Index in ParentIndex, and an item's total adds its children recursively. The event
''' handlers are attached only between Load and FormClosing.
''' </summary>
Public Class frmSecondaryActive

    ''' <summary>
    ''' Set once by the constructor and read only in Load to choose which sale's items are fetched
    ''' from the database.
    ''' </summary>
    Private m_lngSaleID As Long
    ''' <summary>
    ''' Declared WithEvents, so assigning an instance wires up the three Handles methods below, and
    ''' setting it to Nothing unhooks them.
    ''' </summary>
    Private WithEvents m_amMessenger As ApplicationMessager
    ''' <summary>
    ''' Single store of the displayed lines, and each row is found by its Index, which holds the
    ''' sale line ID. Every add, update, remove and total works on this one instance.
    ''' </summary>
    Private m_dtSaleLines As dsSaleEntry.dtSaleLinesDataTable

    Private m_strOrigFontSizes() As Single = New Single() {36, 48, 48, 56.25!}

    Public Sub New(lngSaleID As Long)
        InitializeComponent()

        m_lngSaleID = lngSaleID

        m_dtSaleLines = New dsSaleEntry.dtSaleLinesDataTable()
        ' sdmSale is handed this same table instance, so the rows edited here are the ones its
        ' SelectedRootRow is drawn from in UpdateDisplay.
        sdmSale.SaleLinesTable = m_dtSaleLines
    End Sub

    Private Sub frmSecondaryActive_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Created in Load rather than in the constructor, so item events start arriving only after
        ' the form loads and only alongside the database snapshot taken just below.
        m_amMessenger = New ApplicationMessager()

        PopulateItems(m_lngSaleID)
    End Sub

    Private Sub frmSecondaryActive_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Releasing the WithEvents field detaches the handlers, so later sale events no longer
        ' touch this closing form's rows or labels.
        m_amMessenger = Nothing
    End Sub

    ''' <summary>
    ''' Only the display fields are forwarded, and barcode, tax amounts, notes and the notify flag
    ''' are dropped. lngSaleID is not compared with m_lngSaleID.
    ''' </summary>
    Private Sub EventHandlerSaleItemAdded(lngSaleID As Long, intLineID As Integer, strBarcode As String, strDescription As String, blnWeightBased As Boolean, blnTaxable As Boolean, decQuantity As Decimal, decWeight As Decimal, decPricePerUnitIncTax As Decimal, decTaxPerItem As Decimal, decPriceTotalExTax As Decimal, decTaxTotal As Decimal, decLineTotal As Decimal, blnManualWeight As Boolean, blnManualPrice As Boolean, blnIsWeightCalculated As Boolean, strNotes As String, blnNeedNotify As Boolean, intParentIndex As Integer?, blnIsSpecial As Boolean) Handles m_amMessenger.SaleItemAdded
        AddItem(intLineID, decQuantity, strDescription, decWeight, decLineTotal, decPricePerUnitIncTax, blnTaxable, blnWeightBased, blnManualWeight, blnManualPrice, blnIsWeightCalculated, intParentIndex, blnIsSpecial)
    End Sub

    Private Sub EventHandlerSaleItemUpdated(lngSaleID As Long, intLineID As Integer, intNewLineID As Integer, strBarcode As String, strDescription As String, blnWeightBased As Boolean, blnTaxable As Boolean, decQuantity As Decimal, decWeight As Decimal, decPricePerUnitIncTax As Decimal, decTaxPerItem As Decimal, decPriceTotalExTax As Decimal, decTaxTotal As Decimal, decLineTotal As Decimal, blnManualWeight As Boolean, blnManualPrice As Boolean, blnIsWeightCalculated As Boolean, strNotes As String, blnNeedNotify As Boolean, intParentIndex As Integer?, blnIsSpecial As Boolean) Handles m_amMessenger.SaleItemUpdated
        ' intLineID finds the existing row and intNewLineID becomes its new Index, so an update
        ' can also renumber a line.
        UpdateItem(intLineID, intNewLineID, decQuantity, strDescription, decWeight, decLineTotal, decPricePerUnitIncTax, blnTaxable, blnWeightBased, blnManualWeight, blnManualPrice, blnIsWeightCalculated, intParentIndex, blnIsSpecial)
    End Sub

    Private Sub EventHandlerSaleItemRemoved(lngSaleID As Long, intLineID As Integer) Handles m_amMessenger.SaleItemRemoved
        RemoveItem(intLineID)
    End Sub

    Private Sub PopulateItems(lngSaleID As Long)
        Try
            ' One Pricing object is built with the configured tax rate and reused, and each loop
            ' pass resets its product details before any price is read from it.
            Dim cPricing As New Pricing(modGlobals.Config.TaxRate)

            Dim lstItems As List(Of DbCustSaleItem)
            Using SQLConn As New SqlClient.SqlConnection(modGlobals.g_strConnectionString)
                SQLConn.Open()
                ' The Using block closes the connection even if loading throws, and a throw here
                ' jumps to the Catch below.
                lstItems = DbCustSaleItem.LoadBySaleID(lngSaleID, SQLConn)
                SQLConn.Close()
            End Using

            ' Cleared before refilling so that repopulating never duplicates rows.
            m_dtSaleLines.Rows.Clear()
            If lstItems.Count > 0 Then
                For Each item As DbCustSaleItem In lstItems
                    cPricing.UpdateProductDetails(item.fldSaleProductQuantity, item.fldSaleProductWeight, item.fldSaleProductWeightBased.GetValueOrDefault(), item.fldProductTax)

                    ' A price-break price is used only when it is strictly lower than the stored
                    ' unit price. For example, stored 5.00 with break 4.50 gives 4.50, but a break
                    ' of 5.50 keeps 5.00. A missing stored unit price throws, and the Catch then
                    ' empties the display.
                    Dim blnUseCalculatedBreakPrice As Boolean = item.PriceBreakPricePerUnitIncTax.HasValue AndAlso item.PriceBreakPricePerUnitIncTax.Value < item.fldSaleProductPricePerUnit.Value
                    cPricing.PricePerUnitIncTax = If(blnUseCalculatedBreakPrice, item.PriceBreakPricePerUnitIncTax.Value, item.fldSaleProductPricePerUnit.Value)

                    ' The line total passed in is Pricing's PricePerLineIncTax, recomputed from
                    ' quantity, weight and the chosen unit price rather than read from the stored
                    ' line. Each AddItem call also refreshes the labels.
                    AddItem(item.fldSaleProductID, item.fldSaleProductQuantity, item.fldSaleProductDescription, item.fldSaleProductWeight, cPricing.PricePerLineIncTax, cPricing.PricePerUnitIncTax, item.fldProductTax, item.fldSaleProductWeightBased.GetValueOrDefault(), item.fldSaleProductManualWeight.GetValueOrDefault(), item.fldSaleProductManualPrice, item.IsWeightCalculated.GetValueOrDefault(), item.ParentSaleProductID, item.IsSpecial.GetValueOrDefault())
                Next
            End If

            UpdateDisplay()
        Catch ex As Exception
            ' On any failure every row is dropped and the item name and price labels are blanked,
            ' so no partial sale is shown. The measure and subtotal labels keep their text.
            m_dtSaleLines.Rows.Clear()
            lblItemName.Text = ""
            lblItemPrice.Text = ""
        End Try
    End Sub
    Private Sub AddItem(intItemIndex As Integer, decQuantity As Decimal, strDescription As String, decWeight As Decimal, decPrice As Decimal, decPricePerUnitIncTax As Decimal, blnTaxable As Boolean, blnWeightBased As Boolean, blnManualWeight As Boolean, blnManualPrice As Boolean, blnIsWeightCalculated As Boolean, intParentIndex As Integer?, blnIsSpecial As Boolean)
        Try
            Dim strItemDescription As String = strDescription

            ' A leading asterisk marks taxable lines in the description.
            If blnTaxable Then strItemDescription = "* " & strItemDescription

            If blnWeightBased Then
                If blnManualPrice OrElse blnIsWeightCalculated Then
                    ' Manual price or calculated weight is checked before manual weight and shows
                    ' a dashed weight. With 3 weight decimal places this gives "Apples (-.---kg)",
                    ' and with 0 it gives "Apples (-kg)".
                    strItemDescription &= " (-" & IIf(modGlobals.Config.WeightDecimalPlaces > 0, "." & New String("-"c, modGlobals.Config.WeightDecimalPlaces), "") & "kg)"
                ElseIf blnManualWeight Then
                    ' A manual weight keeps its value but adds an asterisk after kg. With 1.25 and
                    ' 3 decimal places this reads "(1.250kg*)", and "N" formatting applies the
                    ' culture's group and decimal separators.
                    strItemDescription &= " (" & decWeight.ToString("N" & modGlobals.Config.WeightDecimalPlaces) & "kg*)"
                Else
                    strItemDescription &= " (" & decWeight.ToString("N" & modGlobals.Config.WeightDecimalPlaces) & "kg)"
                End If
            End If

            ' Errors are swallowed by the empty Catch, so a failed add leaves the display as it
            ' was, with no message.
            SaleDisplayCreateRow(intItemIndex, decQuantity, strItemDescription, decWeight, decPrice, decPricePerUnitIncTax, blnTaxable, blnWeightBased, blnManualWeight, blnManualPrice, blnIsWeightCalculated, intParentIndex)
            UpdateDisplay()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub UpdateItem(intItemIndex As Integer, intNewItemIndex As Integer, decQuantity As Decimal, strDescription As String, decWeight As Decimal, decPrice As Decimal, decPricePerUnitIncTax As Decimal, blnTaxable As Boolean, blnWeightBased As Boolean, blnManualWeight As Boolean, blnManualPrice As Boolean, blnIsWeightCalculated As Boolean, intParentIndex As Integer?, blnIsSpecial As Boolean)
        Try
            ' Linear scan by Index. If no row matches, nothing changes, but the display is still
            ' refreshed.
            For Each drRow As dsSaleEntry.dtSaleLinesRow In m_dtSaleLines.Rows
                If drRow.Index = intItemIndex Then
                    Dim strItemDescription As String = strDescription

                    If blnTaxable Then strItemDescription = "* " & strItemDescription

                    If blnWeightBased Then
                        If blnManualPrice OrElse blnIsWeightCalculated Then
                            ' These description rules duplicate AddItem's, so a change to one must
                            ' be copied to the other or added and updated lines will read
                            ' differently.
                            strItemDescription &= " (-" & IIf(modGlobals.Config.WeightDecimalPlaces > 0, "." & New String("-"c, modGlobals.Config.WeightDecimalPlaces), "") & "kg)"
                        ElseIf blnManualWeight Then
                            strItemDescription &= " (" & decWeight.ToString("N" & modGlobals.Config.WeightDecimalPlaces) & "kg*)"
                        Else
                            strItemDescription &= " (" & decWeight.ToString("N" & modGlobals.Config.WeightDecimalPlaces) & "kg)"
                        End If
                    End If

                    SaleDisplayUpdateRow(drRow, intNewItemIndex, decQuantity, strItemDescription, decWeight, decPrice, decPricePerUnitIncTax, blnTaxable, blnWeightBased, blnManualWeight, blnManualPrice, blnIsWeightCalculated, intParentIndex)

                    ' Only the first row with a matching Index is updated.
                    Exit For
                End If
            Next

            UpdateDisplay()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub RemoveItem(intItemIndex As Integer)
        Try
            For Each drRow As dsSaleEntry.dtSaleLinesRow In m_dtSaleLines.Rows
                If drRow.Index = intItemIndex Then
                    ' The loop is left right after the removal instead of going on through a Rows
                    ' collection it has just changed. Rows whose ParentIndex pointed at the
                    ' removed row are left in place.
                    SaleDisplayRemoveRow(drRow)
                    Exit For
                End If
            Next

            UpdateDisplay()
        Catch ex As Exception
        End Try
    End Sub

    Private Function SaleDisplayCreateRow(intItemIndex As Integer, decQuantity As Decimal, strDescription As String, decWeight As Decimal, decPrice As Decimal, decPricePerUnitIncTax As Decimal, blnTaxable As Boolean, blnWeightBased As Boolean, blnManualWeight As Boolean, blnManualPrice As Boolean, blnIsWeightCalculated As Boolean, intParentIndex As Integer?) As dsSaleEntry.dtSaleLinesRow
        ' All columns are filled here so the row can be added to the typed table, including
        ' line-level values that only this display uses.
        Dim drNewRow As dsSaleEntry.dtSaleLinesRow = m_dtSaleLines.NewdtSaleLinesRow()

        drNewRow.Index = intItemIndex
        drNewRow.Description = strDescription
        drNewRow.WeightBased = blnWeightBased
        drNewRow.Taxable = blnTaxable
        drNewRow.Quantity = decQuantity
        drNewRow.Weight = decWeight
        drNewRow.PricePerUnitIncTax = decPricePerUnitIncTax
        drNewRow.PriceTotal = decPrice
        ' GrandTotal is set equal to the line price, with no surcharge or discount applied, and
        ' both UpdateDisplay and GetItemTotal sum GrandTotal.
        drNewRow.GrandTotal = decPrice
        drNewRow.ManualWeight = blnManualWeight
        drNewRow.ManualPrice = blnManualPrice
        drNewRow.IsWeightCalculated = blnIsWeightCalculated
        drNewRow.IsPriceBreak = False
        drNewRow.IsSurchargeRow = False
        drNewRow.IsDiscountable = True

        ' Set fields to blank to keep them happy
        If intParentIndex.HasValue Then
            ' A value makes this row a child of the row whose Index matches, and a null
            ' ParentIndex marks a root row that HasChildItems and GetItemTotal skip as a child.
            drNewRow.ParentIndex = intParentIndex.Value
        Else
            drNewRow.SetParentIndexNull()
        End If
        drNewRow.SaleID = 0
        drNewRow.CostPrice = 0
        drNewRow.ProductCode = ""

        ' Adding to the shared table is what makes the line reach sdmSale and the totals.
        m_dtSaleLines.AdddtSaleLinesRow(drNewRow)

        Return drNewRow
    End Function

    Private Sub SaleDisplayUpdateRow(drRow As dsSaleEntry.dtSaleLinesRow, intItemIndex As Integer, decQuantity As Decimal, strDescription As String, decWeight As Decimal, decPrice As Decimal, decPricePerUnitIncTax As Decimal, blnTaxable As Boolean, blnWeightBased As Boolean, blnManualWeight As Boolean, blnManualPrice As Boolean, blnIsWeightCalculated As Boolean, intParentIndex As Integer?)
        ' Only the displayed fields are rewritten. CostPrice, ProductCode and the price-break,
        ' surcharge and discount flags keep the values set at creation.
        drRow.SaleID = 0
        drRow.Index = intItemIndex
        drRow.Description = strDescription
        drRow.WeightBased = blnWeightBased
        drRow.Taxable = blnTaxable
        drRow.Quantity = decQuantity
        drRow.Weight = decWeight
        drRow.PricePerUnitIncTax = decPricePerUnitIncTax
        drRow.PriceTotal = decPrice
        drRow.GrandTotal = decPrice
        drRow.ManualWeight = blnManualWeight
        drRow.ManualPrice = blnManualPrice
        drRow.IsWeightCalculated = blnIsWeightCalculated

        If intParentIndex.HasValue Then
            drRow.ParentIndex = intParentIndex.Value
        Else
            drRow.SetParentIndexNull()
        End If
    End Sub

    Private Sub SaleDisplayRemoveRow(drRow As dsSaleEntry.dtSaleLinesRow)
        ' Only this row is removed, and any children that reference it stay in the table.
        m_dtSaleLines.RemovedtSaleLinesRow(drRow)
    End Sub

    Private Sub UpdateDisplay()
        Dim decTotal As Decimal

        ' Recalculate total Sub-Total
        For Each drItem As dsSaleEntry.dtSaleLinesRow In m_dtSaleLines
            ' The subtotal sums GrandTotal over every row, children included, so each line counts
            ' once. A selected item's price instead rolls its children into its own total.
            decTotal += drItem.GrandTotal
        Next

        ' "C2" uses the current culture's currency symbol, while the placeholder unit prices below
        ' use a literal "$".
        Dim strTotal As String = decTotal.ToString("C2")

        ' Display details of currently selected item
        Dim drSelectedItem As dsSaleEntry.dtSaleLinesRow = sdmSale.SelectedRootRow

        Dim strDescription As String
        Dim strMeasure As String
        Dim strUnitPrice As String
        Dim strPrice As String

        If drSelectedItem IsNot Nothing Then
            strDescription = drSelectedItem.Description

            If drSelectedItem.WeightBased Then
                If drSelectedItem.ManualPrice Then
                    ' Unlike the description, zero decimal places falls back to "--" here. Two
                    ' places gives "-.--kg NET" and zero gives "---kg NET".
                    strMeasure = "-" & IIf(modGlobals.Config.WeightDecimalPlaces > 0, "." & New String("-"c, modGlobals.Config.WeightDecimalPlaces), "--") & "kg NET"
                ElseIf drSelectedItem.IsWeightCalculated Then
                    strMeasure = "-" & IIf(modGlobals.Config.WeightDecimalPlaces > 0, "." & New String("-"c, modGlobals.Config.WeightDecimalPlaces), "--") & "kg NET"
                ElseIf drSelectedItem.ManualWeight Then
                    strMeasure = drSelectedItem.Weight.ToString("N" & modGlobals.Config.WeightDecimalPlaces) & "kg* NET"
                Else
                    strMeasure = drSelectedItem.Weight.ToString("N" & modGlobals.Config.WeightDecimalPlaces) & "kg NET"
                End If
            Else
                ' Count-based items show the quantity with default Decimal formatting and "ea".
                strMeasure = drSelectedItem.Quantity & " ea"
            End If

            ' A manual price or a row with children has no single meaningful unit price, so a
            ' dashed placeholder is shown in place of PricePerUnitIncTax.
            If drSelectedItem.ManualPrice OrElse (HasChildItems(drSelectedItem)) Then
                If drSelectedItem.WeightBased Then
                    strUnitPrice = "$-.--/kg"
                Else
                    strUnitPrice = "$-.--/ea"
                End If
            Else
                If drSelectedItem.WeightBased Then
                    If drSelectedItem.IsWeightCalculated Then
                        strUnitPrice = "$-.--/kg"
                    Else
                        strUnitPrice = drSelectedItem.PricePerUnitIncTax.ToString("C2") & "/kg"
                    End If
                Else
                    strUnitPrice = drSelectedItem.PricePerUnitIncTax.ToString("C2") & "/ea"
                End If
            End If

            ' The price label shows the item plus all of its descendants, through GetItemTotal.
            strPrice = GetItemTotal(drSelectedItem).ToString("C2")
        Else
            strDescription = String.Empty
            strMeasure = String.Empty
            strUnitPrice = String.Empty
            strPrice = String.Empty
        End If

        lblItemName.Text = strDescription
        ' With nothing selected both parts are empty, so this label reads just " @ ".
        lblItemMeasurePriceUnit.Text = strMeasure & " @ " & strUnitPrice
        lblItemPrice.Text = strPrice
        lblSubTotal.Text = strTotal
    End Sub

    ''' <summary>
    ''' Totals a row plus every descendant by recursing on each row whose ParentIndex equals this
    ''' row's Index. For example, a parent with 10.00, a child with 3.00 and a grandchild with 1.00
    ''' give 14.00. ParentIndex links must form a tree, or the recursion never ends.
    ''' </summary>
    Private Function GetItemTotal(drRow As dsSaleEntry.dtSaleLinesRow) As Decimal
        Dim decTotal As Decimal

        ' Calculate total
        ' Find all child items and recursively total them
        For Each drItem As dsSaleEntry.dtSaleLinesRow In m_dtSaleLines.Rows
            If Not drItem.IsParentIndexNull AndAlso drItem.ParentIndex = drRow.Index Then
                decTotal += GetItemTotal(drItem)
            End If
        Next

        ' Then total up this items sub price
        decTotal += drRow.GrandTotal

        Return decTotal
    End Function

    ''' <summary>
    ''' Scans the whole table and returns on the first row whose ParentIndex equals this row's
    ''' Index.
    ''' </summary>
    Private Function HasChildItems(drRow As dsSaleEntry.dtSaleLinesRow) As Boolean
        For Each drItem As dsSaleEntry.dtSaleLinesRow In m_dtSaleLines.Rows
            If Not drItem.IsParentIndexNull AndAlso drItem.ParentIndex = drRow.Index Then
                Return True
            End If
        Next

        Return False
    End Function

End Class
