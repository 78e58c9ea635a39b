' Lets the user search the cached product list and pick one product, which the caller then reads
' through SelectedProduct. The columns come from configuration. The text typed into each column
' becomes a filter, and header clicks set a single-column sort. A BackgroundWorker filters and
' sorts a snapshot of the parameters off the UI thread. A lock-guarded pair of flags makes sure
' only one search runs at a time, and requests made while a search is running collapse into a
' single rerun. Side buttons open stock query, edit, label print and cache reload dialogs for the
' selected row, subject to operator permissions.
Imports System.Globalization
Imports System.ComponentModel

Public Class frmPopupProductSearch

    Private Const MAX_KEYBOARD_HEIGHT_PIXELS As Integer = 262
    Private Const MAX_KEYBOARD_HEIGHT_PERCENT As Single = 0.5

    ''' <summary>
    ''' Runs the filter and sort in DoWork; RunWorkerCompleted then pushes the result into the grid
    ''' on the UI thread.
    ''' </summary>
    Private WithEvents m_bwSearch As New BackgroundWorker

    ''' <summary>
    ''' Guards the two flags below so that only one RunWorkerAsync is in flight; a busy
    ''' BackgroundWorker would throw if started again.
    ''' </summary>
    Private m_objSyncObject As New Object
    ''' <summary>
    ''' Set when a search is requested while one is running; RunWorkerCompleted then starts one more
    ''' search with the entries current at that moment instead of showing the stale result.
    ''' </summary>
    Private m_blnReprocessingRequired As Boolean
    ''' <summary>
    ''' True from the moment a search starts until its completion is handled, including any chained
    ''' rerun.
    ''' </summary>
    Private m_blnIsProcessing As Boolean

    'The returned product from this form.
    Private m_pProduct As Product

    'Objects used to sort the product list
    Private m_cCompare As New Comparer(System.Globalization.CultureInfo.InvariantCulture)
    ''' <summary>
    ''' Holds at most one item, because header clicks only ever clear it or add a single entry; it
    ''' is passed to every search so results keep the chosen order.
    ''' </summary>
    Private m_lstSortItems As New List(Of SortParamItem)

    ''' <summary>
    ''' Stays Nothing unless Accept was pressed with a row selected.
    ''' </summary>
    Friend ReadOnly Property SelectedProduct() As Product
        Get
            Return m_pProduct
        End Get
    End Property

    ''' <summary>
    ''' Builds the grid columns in the order listed in ProductQueryFields, using fresh column
    ''' objects from GenerateColumnDictionary, then shows the unfiltered product list.
    ''' </summary>
    Private Sub frmSaleProductMenu_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load

        'Preset the columns
        modGlobals.g_objDisplayManager.CheckFormBounds(Me)

        Dim strColumns() As String
        Dim pdfColumn As ProductDisplayColumn

        Dim dicColumns As Dictionary(Of String, ProductDisplayColumn) = GenerateColumnDictionary()
        Me.pdceProducts.Columns.Clear()
        For Each strEachColumn As String In modGlobals.Config.ProductQueryFields
            ' Each entry is "Name" or "Name|flag". For example, "Description|1" adds the
            ' Description column as editable, while "Barcode" keeps the constructor's default.
            ' Names not in the dictionary are skipped silently.
            strColumns = strEachColumn.Split("|"c)
            If dicColumns.ContainsKey(strColumns(0)) Then
                pdfColumn = dicColumns(strColumns(0))
                If strColumns.Length > 1 Then
                    pdfColumn.Editable = (strColumns(1) = "1")
                End If
                Me.pdceProducts.Columns.Add(pdfColumn)
            End If
        Next

        'Display all the products when the form loads
        PopulateProducts()

    End Sub

    ''' <summary>
    ''' Keeps the action buttons in step with the selection; the click handlers still re-check the
    ''' selection and permission themselves.
    ''' </summary>
    Private Sub pdceProducts_SelectedRowChanged(ByVal sender As Object, ByVal e As ProductDisplayConfigurable.SelectedRowChangedEventArgs) Handles pdceProducts.SelectedRowChanged

        Me.butQuery.Enabled = (e.SelectedProduct IsNot Nothing)
        Me.butEdit.Enabled = (e.SelectedProduct IsNot Nothing AndAlso PermissionSet.CanGetPermission(PermissionEnum.AllowProductEdit, modGlobals.g_psOperatorPermissions))
        ' Label printing also needs a configured label printer, not just the permission.
        Me.butPrint.Enabled = (e.SelectedProduct IsNot Nothing AndAlso PermissionSet.CanGetPermission(PermissionEnum.AllowLabelPrint, modGlobals.g_psOperatorPermissions) AndAlso modGlobals.g_lpLabelPrinter IsNot Nothing)
        Me.butAccept.Enabled = (e.SelectedProduct IsNot Nothing)

    End Sub

    ''' <summary>
    ''' Each click on the same header cycles none → ascending → descending → none. Clicking a
    ''' different header drops the old sort and starts the new column at ascending.
    ''' </summary>
    Private Sub pdceProducts_HeaderClicked(ByVal sender As System.Object, ByVal e As ProductDisplayConfigurable.HeaderClickedEventArgs) Handles pdceProducts.HeaderClicked

        ' Only the first item is compared, since the list never holds more than one.
        If (m_lstSortItems.Count > 0 AndAlso (m_lstSortItems(0).Name <> e.Column.DataMember)) Then

            'The column sort changed to a different field, clear the existing sort items
            m_lstSortItems.Clear()
            'Clear the column sort indicators
            For Each pdcColumn As ProductDisplayColumn In Me.pdceProducts.Columns
                pdcColumn.SortIndicator = Nothing
            Next

        End If

        Dim spiLastSelected As SortParamItem
        ' First click, or first click after a reset: sort ascending on this column.
        If (m_lstSortItems.Count = 0) Then
            spiLastSelected = New SortParamItem(e.Column.DataMember, ComponentModel.ListSortDirection.Ascending)
            m_lstSortItems.Add(spiLastSelected)
            e.Column.SortIndicator = spiLastSelected.SortDirection
        Else
            spiLastSelected = m_lstSortItems(0)
            'the table is already sorted by this column - toggle the sort order
            If (e.Column.SortIndicator.HasValue AndAlso e.Column.SortIndicator.Value = ComponentModel.ListSortDirection.Ascending) Then
                ' The SortParamItem is changed in place, so the list instance passed to later
                ' searches sees the new direction.
                spiLastSelected.SortDirection = ComponentModel.ListSortDirection.Descending
                e.Column.SortIndicator = spiLastSelected.SortDirection
            ElseIf (e.Column.SortIndicator.HasValue AndAlso e.Column.SortIndicator.Value = ComponentModel.ListSortDirection.Descending) Then
                'the table is already sorted by this column in descending order - remove the sort
                m_lstSortItems.Clear()
                e.Column.SortIndicator = Nothing
            End If
        End If

        ' Same start-or-queue pattern as the search button and the keyboard Enter, so a sort
        ' change also triggers a fresh search with the current entries.
        SyncLock m_objSyncObject

            ' A search is already running: mark that a rerun is needed and let RunWorkerCompleted
            ' start it.
            If (m_blnIsProcessing) Then
                m_blnReprocessingRequired = True
                Return
            End If

            m_blnIsProcessing = True

            ' The form stays disabled until RunWorkerCompleted re-enables it, which blocks further
            ' input while the worker runs.
            Me.Enabled = False
            m_bwSearch.RunWorkerAsync(New SearchParams(GetSearchParams(), m_lstSortItems))

        End SyncLock

    End Sub

    ''' <summary>
    ''' Starts a search, or queues a rerun if one is running, using the column entries as they are
    ''' now.
    ''' </summary>
    Private Sub butSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butSearch.Click

        SyncLock m_objSyncObject

            If (m_blnIsProcessing) Then
                m_blnReprocessingRequired = True
                Return
            End If

            m_blnIsProcessing = True

            Me.Enabled = False
            m_bwSearch.RunWorkerAsync(New SearchParams(GetSearchParams(), m_lstSortItems))

        End SyncLock

    End Sub

    ''' <summary>
    ''' Opens the stock query dialog for the selected product's code and description; no permission
    ''' check is applied here.
    ''' </summary>
    Private Sub butQuery_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butQuery.Click

        If pdceProducts.SelectedProduct IsNot Nothing Then

            Dim spProduct As Product = Me.pdceProducts.SelectedProduct
            Using fStockQuery As New frmPopupStockQueryResult

                fStockQuery.ProductCode = spProduct.ProductCode
                fStockQuery.ProductDescription = spProduct.Description
                fStockQuery.ShowDialog(Me)

            End Using

        End If

    End Sub

    ''' <summary>
    ''' Clears the typed entries only; the list shown does not change until the next search.
    ''' </summary>
    Private Sub butClearEntry_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butClearEntry.Click

        Me.pdceProducts.ClearEntries()
        Me.pdceProducts.Focus()

    End Sub

    ''' <summary>
    ''' After the refresh dialog closes, the grid is rebuilt from the cache, showing every
    ''' type-allowed product without the current entries or sort applied.
    ''' </summary>
    Private Sub butReloadCache_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butReloadCache.Click

        Using fRefresh As New frmPopupRefreshCache

            fRefresh.ShowDialog(Me)

        End Using

        'populate products after cache is reloaded
        PopulateProducts()

    End Sub

    ''' <summary>
    ''' The edit dialog is owned by the display manager's primary form rather than this popup.
    ''' </summary>
    Private Sub butEdit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butEdit.Click

        If Me.pdceProducts.SelectedProduct IsNot Nothing Then
            ' Permission is checked again at click time through GetPermission, which receives this
            ' form, rather than relying only on the button's enabled state.
            If PermissionSet.GetPermission(Me, PermissionEnum.AllowProductEdit, modGlobals.g_psOperatorPermissions) Then
                Using fEditProduct As New frmPopupEditProduct
                    fEditProduct.Product = Me.pdceProducts.SelectedProduct
                    fEditProduct.ShowDialog(modGlobals.g_objDisplayManager.PrimaryForm)
                End Using
            End If
        End If

    End Sub

    Private Sub butPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butPrint.Click

        If Me.pdceProducts.SelectedProduct IsNot Nothing Then
            If PermissionSet.GetPermission(Me, PermissionEnum.AllowLabelPrint, modGlobals.g_psOperatorPermissions) Then
                ' The dialog depends on how the product is sold: weight-based products get the
                ' weight label form, all others the quantity form.
                If Me.pdceProducts.SelectedProduct.WeightBased Then
                    'weight based product, print label with weight option
                    Using fPrintLabel As New frmPopupPrintLabelWeight
                        fPrintLabel.Product = Me.pdceProducts.SelectedProduct
                        fPrintLabel.ShowDialog(modGlobals.g_objDisplayManager.PrimaryForm)
                    End Using
                Else
                    'quantity based product, print label with quantity option
                    Using fPrintLabel As New frmPopupPrintLabelQuantity
                        fPrintLabel.Product = Me.pdceProducts.SelectedProduct
                        fPrintLabel.ShowDialog(modGlobals.g_objDisplayManager.PrimaryForm)
                    End Using
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Does nothing when no row is selected, so the dialog cannot return OK with a Nothing product.
    ''' </summary>
    Private Sub butAccept_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butAccept.Click

        If (Me.pdceProducts.SelectedProduct IsNot Nothing) Then
            m_pProduct = Me.pdceProducts.SelectedProduct
            ' Setting DialogResult closes the form when it was shown modally and hands back OK.
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If

    End Sub

    ''' <summary>
    ''' Triggered by the on-screen keyboard's Enter key.
    ''' </summary>
    Private Sub kKeyboard_InputEnter() Handles kKeyboard.InputEnter

        ' Unlike the buttons, an Enter pressed while a search runs is ignored rather than queued,
        ' because this early return skips setting the rerun flag.
        If m_blnIsProcessing Then Return

        SyncLock m_objSyncObject

            If (m_blnIsProcessing) Then
                m_blnReprocessingRequired = True
                Return
            End If

            m_blnIsProcessing = True

            Me.Enabled = False
            m_bwSearch.RunWorkerAsync(New SearchParams(GetSearchParams(), m_lstSortItems))

        End SyncLock

    End Sub

    ''' <summary>
    ''' Runs on a worker thread. It applies the configured type filter and every search entry to
    ''' each cached product (all entries must match), then sorts the matches if a sort is set, and
    ''' returns a ProductCollection in e.Result.
    ''' </summary>
    Private Sub m_bwSearch_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles m_bwSearch.DoWork

        Dim spParams As SearchParams = DirectCast(e.Argument, SearchParams)
        Dim pCurrentProduct As Product

        Dim blnMatch As Boolean
        Dim pcMatches As ProductCollection = New ProductCollection

        For Each pEachProduct As Product In Cache.Products

            blnMatch = True

            ' An empty ProductQueryTypeFilter means no type restriction; otherwise products with
            ' no TypeID are always excluded.
            If modGlobals.Config.ProductQueryTypeFilter.Count > 0 Then
                'Allow only a specific type or types
                If Not pEachProduct.TypeID.HasValue OrElse Not modGlobals.Config.ProductQueryTypeFilter.Contains(pEachProduct.TypeID.Value) Then
                    blnMatch = False
                End If
            End If

            If blnMatch Then
                ' Any failing entry rejects the product and skips the remaining entries. Names
                ' with no Case here, such as a newly added column, filter nothing.
                For Each spiSearchParam As SearchParamItem In spParams.SearchItems

                    Select Case spiSearchParam.Name

                        Case "ProductCode"
                            ' Text fields match on a case-insensitive substring. For example, an
                            ' entry "milk" matches the description "Low Fat Milk 2L".
                            If pEachProduct.ProductCode.IndexOf(spiSearchParam.ValueString, StringComparison.OrdinalIgnoreCase) < 0 Then
                                blnMatch = False
                                Exit For
                            End If
                        Case "Barcode"
                            ' Optional text fields treat Nothing as a non-match whenever an entry
                            ' exists for that column.
                            If pEachProduct.Barcode Is Nothing OrElse pEachProduct.Barcode.IndexOf(spiSearchParam.ValueString, StringComparison.OrdinalIgnoreCase) < 0 Then
                                blnMatch = False
                                Exit For
                            End If
                        Case "Description"
                            If pEachProduct.Description.IndexOf(spiSearchParam.ValueString, StringComparison.OrdinalIgnoreCase) < 0 Then
                                blnMatch = False
                                Exit For
                            End If
                        Case "SupplierName"
                            If pEachProduct.SupplierName Is Nothing OrElse pEachProduct.SupplierName.IndexOf(spiSearchParam.ValueString, StringComparison.OrdinalIgnoreCase) < 0 Then
                                blnMatch = False
                                Exit For
                            End If
                        Case "SupplierProductCode"
                            If pEachProduct.SupplierProductCode.IndexOf(spiSearchParam.ValueString, StringComparison.OrdinalIgnoreCase) < 0 Then
                                blnMatch = False
                                Exit For
                            End If
                        Case "Taxable"
                            ' Boolean columns match exactly. The entry had to parse as True or
                            ' False in GetSearchParams to get here.
                            If pEachProduct.Taxable <> spiSearchParam.ValueBoolean Then
                                blnMatch = False
                                Exit For
                            End If
                        Case "WeightBased"
                            If pEachProduct.WeightBased <> spiSearchParam.ValueBoolean Then
                                blnMatch = False
                                Exit For
                            End If
                        Case "ShelfSize"
                            ' ShelfSize is compared with the Long parsed for its column; products
                            ' without a shelf size never match a size entry.
                            If (Not pEachProduct.ShelfSize.HasValue) OrElse (pEachProduct.ShelfSize.Value <> spiSearchParam.ValueInteger) Then
                                blnMatch = False
                                Exit For
                            End If
                        Case "Package"
                            If pEachProduct.Package Is Nothing OrElse pEachProduct.Package.IndexOf(spiSearchParam.ValueString, StringComparison.OrdinalIgnoreCase) < 0 Then
                                blnMatch = False
                                Exit For
                            End If
                        Case "Category"
                            If pEachProduct.Category Is Nothing OrElse pEachProduct.Category.IndexOf(spiSearchParam.ValueString, StringComparison.OrdinalIgnoreCase) < 0 Then
                                blnMatch = False
                                Exit For
                            End If
                        Case "Type"
                            If pEachProduct.Type Is Nothing OrElse pEachProduct.Type.IndexOf(spiSearchParam.ValueString, StringComparison.OrdinalIgnoreCase) < 0 Then
                                blnMatch = False
                                Exit For
                            End If
                        Case "Location"
                            If pEachProduct.Location Is Nothing OrElse pEachProduct.Location.IndexOf(spiSearchParam.ValueString, StringComparison.OrdinalIgnoreCase) < 0 Then
                                blnMatch = False
                                Exit For
                            End If
                        Case "Grade"
                            If pEachProduct.Grade Is Nothing OrElse pEachProduct.Grade.IndexOf(spiSearchParam.ValueString, StringComparison.OrdinalIgnoreCase) < 0 Then
                                blnMatch = False
                                Exit For
                            End If
                        Case "PricePerUnitIncTax"
                            ' Decimal columns need an exact match. For example, entering 2.5
                            ' matches a price of 2.50 but not 2.49.
                            If pEachProduct.PricePerUnitIncTax <> spiSearchParam.ValueDecimal Then
                                blnMatch = False
                                Exit For
                            End If
                        Case "StockLevel"
                            If pEachProduct.StockLevel <> spiSearchParam.ValueDecimal Then
                                blnMatch = False
                                Exit For
                            End If
                    End Select
                Next
            End If

            ' Matches keep the cache's order unless a sort is applied below.
            If blnMatch Then pcMatches.Add(pEachProduct)

        Next

        'Sort the data 
        If spParams.SortItems.Count > 0 Then

            'Put the products into a generic collection so it can be sorted
            Dim lstSortedProducts As New List(Of Product)(pcMatches)

            'sort the collection in generic list
            lstSortedProducts.Sort(Function(p1 As Product, p2 As Product)
                                       ' Compares by each sort item in turn and uses the first
                                       ' non-zero result as the tie-breaker chain. List.Sort is
                                       ' not stable, so rows that compare equal may come out in
                                       ' any order.
                                       For Each spiSortParam As SortParamItem In spParams.SortItems
                                           Dim intResult As Integer = CompareProducts(p1, p2, spiSortParam)
                                           If intResult <> 0 Then Return intResult
                                       Next
                                       Return 0
                                   End Function)

            'Put the results back in the original collection
            pcMatches.Clear()
            For Each pCurrentProduct In lstSortedProducts
                pcMatches.Add(pCurrentProduct)
            Next

        End If

        ' Read by RunWorkerCompleted only when the work ended without an error.
        e.Result = pcMatches

    End Sub

    ''' <summary>
    ''' Runs synchronously on the UI thread. It shows every product allowed by the type filter in
    ''' cache order, with no entries or sort applied, then focuses the grid on the first column
    ''' marked DefaultSelected.
    ''' </summary>
    Private Sub PopulateProducts()

        Dim pcMatches As ProductCollection = New ProductCollection

        For Each pEachProduct As Product In Cache.Products

            If modGlobals.Config.ProductQueryTypeFilter.Count > 0 Then
                'Allow only a specific type or types
                If Not pEachProduct.TypeID.HasValue OrElse Not modGlobals.Config.ProductQueryTypeFilter.Contains(pEachProduct.TypeID.Value) Then
                    Continue For
                End If
            End If

            pcMatches.Add(pEachProduct)

        Next

        ' Replaces the grid contents entirely; the selection and any previous search result are
        ' discarded.
        Me.pdceProducts.ProductList = pcMatches

        Me.pdceProducts.Focus()

        ' Only the Description column is built with DefaultSelected, so nothing is activated when
        ' configuration leaves it out.
        For Each pcColumn As ProductDisplayColumn In Me.pdceProducts.Columns
            If pcColumn.DefaultSelected Then
                Me.pdceProducts.SetActiveColumn(pcColumn)
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns the culture-invariant comparison of one field of the two products, negated for a
    ''' descending sort. An unrecognised name leaves the value at 0, so that sort item has no
    ''' effect.
    ''' </summary>
    Private Function CompareProducts(ByVal p1 As Product, ByVal p2 As Product, ByVal spiParam As SortParamItem) As Integer

        'Object used to do the comparison
        Dim cCompare As New Comparer(System.Globalization.CultureInfo.InvariantCulture)
        Dim intRetVal As Integer
        Dim intSortValue As Integer

        ' Each case name must match a DataMember from GenerateColumnDictionary for a header click
        ' to sort anything.
        Select Case spiParam.Name
            Case "ProductCode"
                intSortValue = Me.m_cCompare.Compare(p1.ProductCode, p2.ProductCode)
            Case "Barcode"
                intSortValue = Me.m_cCompare.Compare(p1.Barcode, p2.Barcode)
            Case "Description"
                intSortValue = Me.m_cCompare.Compare(p1.Description, p2.Description)
            Case "SupplierName"
                intSortValue = Me.m_cCompare.Compare(p1.SupplierName, p2.SupplierName)
            Case "SupplierProductCode"
                intSortValue = Me.m_cCompare.Compare(p1.SupplierProductCode, p2.SupplierProductCode)
            Case "Taxable"
                intSortValue = Me.m_cCompare.Compare(p1.Taxable, p2.Taxable)
            Case "WeightBased"
                intSortValue = Me.m_cCompare.Compare(p1.WeightBased, p2.WeightBased)
            Case "ShelfSize"
                ' A nullable ShelfSize with no value is boxed as Nothing, and Comparer orders
                ' Nothing before any value, so such products sort first when ascending.
                intSortValue = Me.m_cCompare.Compare(p1.ShelfSize, p2.ShelfSize)
            Case "Package"
                intSortValue = Me.m_cCompare.Compare(p1.Package, p2.Package)
            Case "Category"
                intSortValue = Me.m_cCompare.Compare(p1.Category, p2.Category)
            Case "Type"
                intSortValue = Me.m_cCompare.Compare(p1.Type, p2.Type)
            Case "Location"
                intSortValue = Me.m_cCompare.Compare(p1.Location, p2.Location)
            Case "Grade"
                intSortValue = Me.m_cCompare.Compare(p1.Grade, p2.Grade)
            Case "StockLevel"
                intSortValue = Me.m_cCompare.Compare(p1.StockLevel, p2.StockLevel)
            Case "PricePerUnitIncTax"
                intSortValue = Me.m_cCompare.Compare(p1.PricePerUnitIncTax, p2.PricePerUnitIncTax)
        End Select

        'Do Sorting

        ' If the columns are in descending order then change the sort so that it comes out
        ' in descending order
        If (spiParam.SortDirection = ListSortDirection.Descending) Then
            ' Negating reverses the order. For example, comparing "A" with "B" gives -1 ascending
            ' and 1 descending.
            intRetVal = -intSortValue
        Else
            intRetVal = intSortValue
        End If

        Return intRetVal

    End Function
    ''' <summary>
    ''' Runs on the UI thread. It either chains the queued rerun, showing nothing from this pass, or
    ''' displays the result and re-enables the form.
    ''' </summary>
    Private Sub m_bwSearch_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles m_bwSearch.RunWorkerCompleted

        If e.Error Is Nothing Then

            'Finished OK
            SyncLock m_objSyncObject
                m_blnIsProcessing = False
                ' A request arrived during the search, so this result is discarded and a new
                ' search starts with the latest entries and sort. The form stays disabled and
                ' m_blnIsProcessing stays True.
                If m_blnReprocessingRequired Then
                    m_blnReprocessingRequired = False
                    m_blnIsProcessing = True
                    ' The early Return leaves Me.Enabled False until the chained search completes.
                    m_bwSearch.RunWorkerAsync(New SearchParams(GetSearchParams(), m_lstSortItems))
                    Return
                End If
            End SyncLock

            'Populate the search results 
            Me.pdceProducts.ProductList = DirectCast(e.Result, ProductCollection)
            ' Clears the selection after a new list is shown, which should fire SelectedRowChanged
            ' and disable the row buttons.
            Me.pdceProducts.SelectedProduct = Nothing

        Else
            ' On error, both flags are reset so the next request starts a new search. The grid
            ' keeps its previous list, and any queued rerun is dropped.
            SyncLock m_objSyncObject
                m_blnReprocessingRequired = False
                m_blnIsProcessing = False
            End SyncLock
        End If

        ' Reached on success without a rerun, and on error.
        Me.Enabled = True

    End Sub

    ''' <summary>
    ''' Turns each non-empty column entry into a typed search item keyed by the column's DataMember.
    ''' Entries that fail to parse for a Boolean, Decimal or Long column are left out, so they
    ''' filter nothing.
    ''' </summary>
    Private Function GetSearchParams() As List(Of SearchParamItem)

        Dim lstSearchItems As New List(Of SearchParamItem)

        For intColIndex As Integer = 0 To Me.pdceProducts.Columns.Count - 1

            If Me.pdceProducts(intColIndex).Length > 0 Then

                Dim strCaption As String = Me.pdceProducts.Columns(intColIndex).DataMember
                ' Upper-casing does not change the Boolean parse, because Boolean.TryParse ignores
                ' case. Text matching in DoWork is case-insensitive anyway.
                Dim strValue As String = Me.pdceProducts(intColIndex).ToUpper
                If Me.pdceProducts.Columns(intColIndex).Type Is GetType(String) Then
                    lstSearchItems.Add(New SearchParamItem(strCaption, strValue))
                ElseIf Me.pdceProducts.Columns(intColIndex).Type Is GetType(Boolean) Then
                    Dim blnValue As Boolean
                    ' Only entries such as "true" or "FALSE" pass. Any other text in the WB or Tax
                    ' column is ignored.
                    If Boolean.TryParse(strValue, blnValue) Then lstSearchItems.Add(New SearchParamItem(strCaption, blnValue))
                ElseIf Me.pdceProducts.Columns(intColIndex).Type Is GetType(Decimal) Then
                    Dim decValue As Decimal
                    ' Decimal.TryParse uses the current culture, so the decimal separator follows
                    ' the machine's settings.
                    If Decimal.TryParse(strValue, decValue) Then lstSearchItems.Add(New SearchParamItem(strCaption, decValue))
                ElseIf Me.pdceProducts.Columns(intColIndex).Type Is GetType(Long) Then
                    Dim lngValue As Long
                    ' Long-typed columns (ShelfSize) use the Long constructor, which fills
                    ' ValueInteger.
                    If Long.TryParse(strValue, lngValue) Then lstSearchItems.Add(New SearchParamItem(strCaption, lngValue))
                End If
            End If
        Next

        Return lstSearchItems

    End Function

    ''' <summary>
    ''' Defines every column the form can show, keyed by the DataMember name used in
    ''' ProductQueryFields and in the Select Case blocks of DoWork and CompareProducts. A new column
    ''' needs matching cases in both to filter and sort.
    ''' </summary>
    Private Function GenerateColumnDictionary() As Dictionary(Of String, ProductDisplayColumn)

        Dim dict As New Dictionary(Of String, ProductDisplayColumn)

        Dim pdcFieldPLU As New ProductDisplayColumn("PLU", "ProductCode", 129)
        pdcFieldPLU.Type = GetType(String)
        dict.Add("ProductCode", pdcFieldPLU)

        Dim pdcFieldDescription As New ProductDisplayColumn("Description", "Description", 129, True)
        pdcFieldDescription.Type = GetType(String)
        ' PopulateProducts activates this column when the form opens.
        pdcFieldDescription.DefaultSelected = True
        dict.Add("Description", pdcFieldDescription)

        Dim pdcFieldShelfSize As New ProductDisplayColumn("Size", "ShelfSize", 65)
        ' Typed as Long so that its entry is parsed with Long.TryParse and compared against the
        ' nullable ShelfSize.
        pdcFieldShelfSize.Type = GetType(Long)
        dict.Add("ShelfSize", pdcFieldShelfSize)

        Dim pdcFieldProductPackage As New ProductDisplayColumn("Pack", "Package", 65)
        pdcFieldProductPackage.Type = GetType(String)
        dict.Add("Package", pdcFieldProductPackage)

        Dim pdcFieldWeightBased As New ProductDisplayColumn("WB", "WeightBased", 65)
        pdcFieldWeightBased.Type = GetType(Boolean)
        dict.Add("WeightBased", pdcFieldWeightBased)

        ' Stock shows up to three decimals and price as currency with two, both right-aligned;
        ' filtering still needs the exact decimal value.
        Dim pdcFieldStock As New ProductDisplayColumn("Stock", "StockLevel", 65, "{0:0.###}", StringAlignment.Far)
        pdcFieldStock.Type = GetType(Decimal)
        dict.Add("StockLevel", pdcFieldStock)

        Dim pdcFieldPrice As New ProductDisplayColumn("Price", "PricePerUnitIncTax", 100, "{0:C2}", StringAlignment.Far)
        pdcFieldPrice.Type = GetType(Decimal)
        dict.Add("PricePerUnitIncTax", pdcFieldPrice)

        Dim pdcFieldSupplier As New ProductDisplayColumn("Supplier", "SupplierName", 129)
        pdcFieldSupplier.Type = GetType(String)
        dict.Add("SupplierName", pdcFieldSupplier)

        Dim pdcFieldSupplierProductCode As New ProductDisplayColumn("S. Item Code", "SupplierProductCode", 129)
        pdcFieldSupplierProductCode.Type = GetType(String)
        dict.Add("SupplierProductCode", pdcFieldSupplierProductCode)

        Dim pdcFieldBarcode As New ProductDisplayColumn("Barcode", "Barcode", 129)
        pdcFieldBarcode.Type = GetType(String)
        dict.Add("Barcode", pdcFieldBarcode)

        Dim pdcFieldLocation As New ProductDisplayColumn("Location", "Location", 129)
        pdcFieldLocation.Type = GetType(String)
        dict.Add("Location", pdcFieldLocation)

        Dim pdcFieldGrade As New ProductDisplayColumn("Grade", "Grade", 129)
        pdcFieldGrade.Type = GetType(String)
        dict.Add("Grade", pdcFieldGrade)

        Dim pdcFieldCategory As New ProductDisplayColumn("Category", "Category", 129)
        pdcFieldCategory.Type = GetType(String)
        dict.Add("Category", pdcFieldCategory)

        Dim pdcFieldType As New ProductDisplayColumn("Type", "Type", 129)
        pdcFieldType.Type = GetType(String)
        dict.Add("Type", pdcFieldType)

        Dim pdcFieldTaxable As New ProductDisplayColumn("Tax", "Taxable", 65)
        pdcFieldTaxable.Type = GetType(Boolean)
        dict.Add("Taxable", pdcFieldTaxable)

        Return dict

    End Function

    'Sort parameter item (item to sort on and sort direction)
    Private Class SortParamItem

        ''' <summary>
        ''' The name is fixed at construction, while SortDirection is changed in place when the same
        ''' header is clicked again.
        ''' </summary>
        Private _Name As String
        Private _SortDirection As ListSortDirection

        Public ReadOnly Property Name() As String
            Get
                Return _Name
            End Get
        End Property

        Public Property SortDirection() As ListSortDirection
            Get
                Return _SortDirection
            End Get
            Set(ByVal value As ListSortDirection)
                _SortDirection = value
            End Set
        End Property

        Public Sub New(ByVal strName As String, ByVal lsdSortDirection As ListSortDirection)

            _Name = strName
            Me.SortDirection = lsdSortDirection

        End Sub


    End Class

    'Search item for finding specific products
    Private Class SearchParamItem

        ''' <summary>
        ''' Only the Value field set by the chosen constructor is meaningful. The others keep their
        ''' defaults, and DoWork reads the one that fits the column named in Name.
        ''' </summary>
        Public Name As String

        Public ValueString As String
        ''' <summary>
        ''' Holds a Long despite its name; it is filled by the Long constructor for ShelfSize.
        ''' </summary>
        Public ValueInteger As Long
        Public ValueBoolean As Boolean
        Public ValueDecimal As Decimal

        Public Sub New(ByVal strName As String, ByVal strValue As String)

            Name = strName
            ' Stored upper-cased, which the case-insensitive matching in DoWork does not depend
            ' on.
            ValueString = strValue.ToUpper

        End Sub

        Public Sub New(ByVal strName As String, ByVal lngValue As Long)

            Name = strName
            ValueInteger = lngValue

        End Sub

        Public Sub New(ByVal strName As String, ByVal blnValue As Boolean)

            Name = strName
            ValueBoolean = blnValue

        End Sub

        Public Sub New(ByVal strName As String, ByVal decValue As Decimal)

            Name = strName
            ValueDecimal = decValue

        End Sub

    End Class

    'For passing the search and sort params
    Private Class SearchParams

        ''' <summary>
        ''' Bundles the entries and sort items into the single argument that RunWorkerAsync passes
        ''' to DoWork.
        ''' </summary>
        Public ReadOnly Property SearchItems() As List(Of SearchParamItem)
            Get
                Return _SearchItems
            End Get
        End Property

        Public ReadOnly Property SortItems() As List(Of SortParamItem)
            Get
                Return _SortItems
            End Get
        End Property

        Private _SearchItems As List(Of SearchParamItem)
        Private _SortItems As List(Of SortParamItem)

        Public Sub New(ByVal lstSearchItems As List(Of SearchParamItem), ByVal lstSortItems As List(Of SortParamItem))

            _SearchItems = lstSearchItems
            _SortItems = lstSortItems

        End Sub

    End Class

End Class
