''' <summary>
''' Lets the operator pick product option items and add-ons for one parent sale line, editing the
''' caller's ChildSaleLines list in place. On load it builds one chooser per product option of the
''' parent's product code, in Order, and links each chooser to the child line that already carries
''' that option's ID. It also builds one button per add-on and can apply each chooser's default.
''' Choosing an item or pressing Save runs ApplyChanges, which writes chooser selections into child
''' lines, while add-on buttons append lines directly. RefreshProductDisplay rebuilds the grid with
''' the parent as row 0 and the children after it, so a grid row index minus one is the
''' ChildSaleLines index.
''' </summary>
Public Class frmPopupProductOptions
    Private m_lstChoosers As List(Of ChoiceEntry)
    Private m_dtSaleLines As dsSaleEntry.dtSaleLinesDataTable

    Public Property ParentSaleLine As Line
    Public Property ChildSaleLines As List(Of Line)
    Public Property ApplyDefaults As Boolean

    Private Sub frmPopupProductOptions_Load(sender As Object, e As EventArgs) Handles Me.Load
        g_objDisplayManager.CheckFormBounds(Me)
        Populate()
        RefreshProductDisplay()
    End Sub

    Private Sub butSave_Click(sender As Object, e As EventArgs) Handles butSave.Click
        ' Applying again before closing writes selections that no chooser event has synced yet,
        ' such as defaults set while loading.
        ApplyChanges()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub sdcLines_SelectedRowChanged(sender As Object, e As SaleDisplayConfigurable.SelectedRowChangedEventArgs) Handles sdcLines.SelectedRowChanged
        ' Only child rows with no product option ID can be removed, and those are the add-on
        ' lines; an option line goes away when its chooser is cleared.
        If sdcLines.SelectedRow.IsParentIndexNull Then
            butRemove.Enabled = False
        Else
            butRemove.Enabled = sdcLines.SelectedRow.IsProductOptionIDNull
        End If
    End Sub

    Private Sub ProductAddonChooser_OperatorChoseItem(sender As Object, e As EventArgs)
        ApplyChanges()
        RefreshProductDisplay()
    End Sub

    Private Sub Addon_Clicked(sender As Object, e As EventArgs)
        ' The Tag was set in CreateAddonButton.
        Dim ppaAddon As DbPcsPosProductAddon = DirectCast(DirectCast(sender, Button).Tag, DbPcsPosProductAddon)
        If ppaAddon IsNot Nothing Then
            Dim pProduct As Product
            Dim pPricing As Pricing

            Dim sProductCode = ppaAddon.ProductCodeAddon
            ' A blank or uncached add-on code adds nothing, but the grid is still refreshed.
            If Not String.IsNullOrEmpty(sProductCode) AndAlso Cache.ProductsByCode.ContainsKey(sProductCode) Then
                pProduct = Cache.ProductsByCode(sProductCode)
                ' Quantity 1 with the product's fix weight, taxable flag and ex-tax unit price,
                ' built the same way as in ApplyChanges.
                pPricing = New Pricing(1, pProduct.FixWeight, False, pProduct.Taxable, pProduct.PricePerUnitExTax)
            Else
                pProduct = Nothing
                pPricing = Nothing
            End If

            If pProduct IsNot Nothing Then
                Dim newLine As New Line
                ' Passing Nothing for the option leaves the line with no option link, which is
                ' what lets butRemove enable for it.
                newLine.UpdateSaleLine(pProduct, pPricing, Nothing)
                ChildSaleLines.Add(newLine)
            End If
            RefreshProductDisplay()
        End If
    End Sub

    Private Sub butRemove_Click(sender As Object, e As EventArgs) Handles butRemove.Click
        Dim lSelectedIndex = m_dtSaleLines.Rows.IndexOf(sdcLines.SelectedRow)
        If lSelectedIndex >= 0 Then
            ' Row 0 is the parent, so grid row 3 maps to ChildSaleLines(2).
            ChildSaleLines.RemoveAt(lSelectedIndex - 1)
            m_dtSaleLines.Rows.Remove(sdcLines.SelectedRow)
        End If

        RefreshProductDisplay()
    End Sub

    Private Sub Populate()
        Dim dictLinesByProductOptionID As New Dictionary(Of Guid, Line)
        For Each sl In ChildSaleLines
            If sl.ProductOptionID.HasValue Then
                ' If two lines share an option ID, the later one wins.
                dictLinesByProductOptionID(sl.ProductOptionID.Value) = sl
            End If
        Next

        m_lstChoosers = New List(Of ChoiceEntry)
        For Each poOption In Cache.ProductOptionsByCode(ParentSaleLine.ProductCode).OrderBy(Function(po) po.Order)

            Dim lAssociatedLine As Line = If(dictLinesByProductOptionID.ContainsKey(poOption.ID), dictLinesByProductOptionID(poOption.ID), Nothing)
            Dim poiSelectedProductOptionItem As ProductOptionItem
            If lAssociatedLine IsNot Nothing Then
                poiSelectedProductOptionItem = poOption.GetItemByProductCode(lAssociatedLine.ProductCode)
            Else
                poiSelectedProductOptionItem = poOption.GetItemByProductCode(Nothing)
            End If

            Dim newProductAddonChooser = CreateOptionChooser(poOption, poiSelectedProductOptionItem)
            Dim newChoiceEntry As New ChoiceEntry(newProductAddonChooser, lAssociatedLine)
            m_lstChoosers.Add(newChoiceEntry)
            slpOptions.Controls.Add(newProductAddonChooser)
        Next

        For Each ppaAddon In Cache.ProductAddonByCode(ParentSaleLine.ProductCode).OrderBy(Function(ppa) ppa.PosProductAddonOrder)
            flpAddons.Controls.Add(CreateAddonButton(ppaAddon))
        Next

        ' Defaults change only the choosers here; the child lines change at the next ApplyChanges.
        If ApplyDefaults Then
            For Each ceEntry As ChoiceEntry In m_lstChoosers
                ceEntry.Chooser.SelectDefaultProductOptionItem()
            Next
        End If
    End Sub

    Private Sub RefreshProductDisplay()
        ' A fresh table is bound on each refresh, so rows taken from the previous table no longer
        ' belong to m_dtSaleLines.
        m_dtSaleLines = New dsSaleEntry.dtSaleLinesDataTable
        Dim newsaleLine = m_dtSaleLines.NewdtSaleLinesRow
        ' The parent gets index 1 and a null parent index, which is how the selection handler
        ' tells it apart from the children.
        ParentSaleLine.UpdateSaleRow(0, 1, Nothing, newsaleLine)
        m_dtSaleLines.Rows.Add(newsaleLine)

        ' Children are numbered from 2 and point to parent index 1, so three children get 2, 3 and
        ' 4.
        Dim currIndex = 2
        For Each sl In ChildSaleLines
            newsaleLine = m_dtSaleLines.NewdtSaleLinesRow
            sl.UpdateSaleRow(0, currIndex, 1, newsaleLine)
            m_dtSaleLines.Rows.Add(newsaleLine)

            currIndex += 1
        Next

        sdcLines.SaleLinesTable = m_dtSaleLines
    End Sub

    Private Function CreateOptionChooser(poOption As ProductOption, poiSelectedProductOptionItem As ProductOptionItem) As ProductOptionChooser
        Dim newProductOptionChooser As New ProductOptionChooser
        newProductOptionChooser.Title = poOption.Title
        newProductOptionChooser.ProductOption = poOption
        newProductOptionChooser.SelectedProductOptionItem = poiSelectedProductOptionItem
        ' Each pick syncs the lines and redraws the grid at once.
        AddHandler newProductOptionChooser.OperatorChoseItem, AddressOf ProductAddonChooser_OperatorChoseItem
        Return newProductOptionChooser
    End Function

    Private Function CreateAddonButton(ppaAddon As DbPcsPosProductAddon) As Button
        Dim newAddonButton As New Button
        newAddonButton.Text = ppaAddon.PosProductAddonName
        newAddonButton.AutoSize = False
        newAddonButton.Size = New Size(85, 67)
        newAddonButton.Margin = New Padding(0)
        newAddonButton.Tag = ppaAddon
        AddHandler newAddonButton.Click, AddressOf Addon_Clicked
        Return newAddonButton
    End Function

    Private Sub ApplyChanges()
        For Each ceEntry As ChoiceEntry In m_lstChoosers
            ' With nothing selected this is Nothing, which leads to the line being removed.
            Dim sProductCode = ceEntry.Chooser.SelectedProductOptionItem?.ProductCode
            Dim pProduct As Product
            Dim pPricing As Pricing

            If Not String.IsNullOrEmpty(sProductCode) AndAlso Cache.ProductsByCode.ContainsKey(sProductCode) Then
                pProduct = Cache.ProductsByCode(sProductCode)
                pPricing = New Pricing(1, pProduct.FixWeight, False, pProduct.Taxable, pProduct.PricePerUnitExTax)
            Else
                pProduct = Nothing
                pPricing = Nothing
            End If

            If pProduct Is Nothing Then
                ' The entry is unlinked so that a later selection creates a new line.
                If ceEntry.AssociatedLine IsNot Nothing Then
                    ChildSaleLines.Remove(ceEntry.AssociatedLine)
                    ceEntry.AssociatedLine = Nothing
                End If
            Else
                Dim lLine As Line
                If ceEntry.AssociatedLine Is Nothing Then
                    lLine = New Line
                Else
                    ' Reusing the linked line updates it in place and keeps its position in
                    ' ChildSaleLines; only new lines are appended.
                    lLine = ceEntry.AssociatedLine
                End If
                ' Unlike add-on lines, this passes the chooser's product option.
                lLine.UpdateSaleLine(pProduct, pPricing, ceEntry.Chooser.ProductOption)
                If ceEntry.AssociatedLine Is Nothing Then
                    ceEntry.AssociatedLine = lLine
                    ChildSaleLines.Add(lLine)
                End If
            End If
        Next
    End Sub
End Class
