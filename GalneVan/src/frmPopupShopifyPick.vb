' A popup form that lists Shopify order picks from SQL Server and lets the user filter them, print
' a picking slip, or complete an order by tendering it as a POS sale. On load, Populate fetches
' picks created within the configured day limit and shows only incomplete ones; a search dialog
' supplies a ShopifyPickFilter that replaces that default view. Selecting a grid row sets
' SelectedRow, which enables or disables the Print and Complete buttons. Completing runs
' TenderOrder, which builds and saves a sale, shows the tender dialog, then records payment and
' links the sale to the pick; only when it returns True is the pick marked complete and removed
' from the list. Each handler disables the form while its async work runs.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Threading.Tasks
Imports Valtatia.Logging

Public Class frmPopupShopifyPick
  ' Models
  Private Class DisplayModel
    Public ReadOnly Property OrderDate As DateTime
    Public ReadOnly Property OrderNo As String
    Public ReadOnly Property FirstName As String
    Public ReadOnly Property LastName As String
    Public ReadOnly Property Company As String
    Public ReadOnly Property Phone As String
    Public ReadOnly Property Email As String
    Public ReadOnly Property Total As Decimal
    <Browsable(False)>
    Public ReadOnly Property Pick As DbPcsPosShopifyOrderPick

    Public Sub New(psopPick As DbPcsPosShopifyOrderPick)
      OrderDate = psopPick.OrderPickCreated
      OrderNo = psopPick.OrderPickShopifyOrderNo
      FirstName = psopPick.OrderPickShopifyFirstName
      LastName = psopPick.OrderPickShopifyLastName
      Company = psopPick.OrderPickShopifyCompany
      Phone = psopPick.OrderPickShopifyPhone
      Email = psopPick.OrderPickShopifyEmail
      Total = psopPick.OrderPickTotalIncTax
      Pick = psopPick
    End Sub
  End Class

  ''' <summary>
  ''' Holds search criteria: a string criterion matches when it occurs anywhere in the pick's field,
  ''' ignoring case, and Fulfilled is compared with OrderPickComplete.
  ''' </summary>
  Public Class ShopifyPickFilter
    Public Property OrderNo As String
    Public Property FirstName As String
    Public Property LastName As String
    Public Property Telephone As String
    Public Property Email As String
    Public Property Fulfilled As Boolean?

    Public Function Apply(lstOrders As List(Of DbPcsPosShopifyOrderPick)) As List(Of DbPcsPosShopifyOrderPick)
      'If all filters are null then just return the original list
      If OrderNo Is Nothing AndAlso FirstName Is Nothing AndAlso LastName Is Nothing AndAlso Telephone Is Nothing AndAlso Email Is Nothing AndAlso Fulfilled Is Nothing Then
        Return lstOrders
      End If

      Dim lstFiltered As New List(Of DbPcsPosShopifyOrderPick)
      For Each pick In lstOrders
        ' Each nested test must pass for the pick to be kept; e.g. OrderNo "10" keeps both "#1001"
        ' and "1100".
        If String.IsNullOrEmpty(OrderNo) OrElse pick.OrderPickShopifyOrderNo.ToLower.Contains(OrderNo.ToLower) Then
          If String.IsNullOrEmpty(FirstName) OrElse pick.OrderPickShopifyFirstName.ToLower.Contains(FirstName.ToLower) Then
            If String.IsNullOrEmpty(LastName) OrElse pick.OrderPickShopifyLastName.ToLower.Contains(LastName.ToLower) Then
              If String.IsNullOrEmpty(Telephone) OrElse pick.OrderPickShopifyPhone.ToLower.Contains(Telephone.ToLower) Then
                If String.IsNullOrEmpty(Email) OrElse pick.OrderPickShopifyEmail.ToLower.Contains(Email.ToLower) Then
                  ' A Fulfilled of False keeps only incomplete picks, True keeps only complete
                  ' ones, and Nothing keeps both.
                  If Fulfilled Is Nothing OrElse pick.OrderPickComplete = Fulfilled Then
                    lstFiltered.Add(pick)
                  End If
                End If
              End If
            End If
          End If
        End If
      Next

      Return lstFiltered
    End Function
  End Class

  '#######################################################################
  ' Declarations
  '#######################################################################
  Private m_blOrders As BindingList(Of DisplayModel)
  ''' <summary>
  ''' Remembered between searches so the search dialog opens with the previous criteria; it stays
  ''' Nothing until the first accepted search.
  ''' </summary>
  Private m_spfFilter As ShopifyPickFilter
  Private m_dmSelectedRow As DisplayModel
  ''' <summary>
  ''' The setter keeps the buttons in step with the selection: Print needs any row, while Complete
  ''' also needs a pick that is not yet complete.
  ''' </summary>
  Private Property SelectedRow As DisplayModel
    Get
      Return m_dmSelectedRow
    End Get
    Set(dmValue As DisplayModel)
      m_dmSelectedRow = dmValue

      butPrint.Enabled = (m_dmSelectedRow IsNot Nothing)
      butComplete.Enabled = (m_dmSelectedRow IsNot Nothing AndAlso Not m_dmSelectedRow.Pick.OrderPickComplete)
    End Set
  End Property


  '#######################################################################
  ' Eventhandlers
  '#######################################################################
  Private Sub dgvOrders_RowStateChanged(sender As Object, e As DataGridViewRowStateChangedEventArgs) Handles dgvOrders.RowStateChanged
    ' Only selection changes matter here; the first selected row becomes SelectedRow, and losing
    ' the last selection clears it.
    If e.StateChanged = DataGridViewElementStates.Selected Then
      If dgvOrders.SelectedRows.Count > 0 Then
        SelectedRow = dgvOrders.SelectedRows(0).DataBoundItem
      Else
        SelectedRow = Nothing
      End If
    End If
  End Sub

  ''' <summary>
  ''' Mono raises no RowStateChanged when a row is selected, only SelectionChanged, and neither when
  ''' the row after a completed order takes the selection; a click on it then selects it.
  ''' </summary>
  Private Sub dgvOrders_SelectionChanged(sender As Object, e As EventArgs) Handles dgvOrders.SelectionChanged, dgvOrders.CellClick
    ' The grid is bound to a BindingList(Of DisplayModel), so DataBoundItem can be cast directly.
    SelectedRow = If(dgvOrders.SelectedRows.Count > 0, DirectCast(dgvOrders.SelectedRows(0).DataBoundItem, DisplayModel), Nothing)
  End Sub

  Private Sub butClose_Click(sender As Object, e As EventArgs) Handles butClose.Click
    DialogResult = DialogResult.Cancel
    Close()
  End Sub


  '#######################################################################
  ' Shared - Class and Module
  '#######################################################################
  Private Function FilterToUnpicked(lstOrders As List(Of DbPcsPosShopifyOrderPick)) As List(Of DbPcsPosShopifyOrderPick)
    Dim lstFiltered As New List(Of DbPcsPosShopifyOrderPick)
    For Each pick In lstOrders
      If Not pick.OrderPickComplete Then
        lstFiltered.Add(pick)
      End If
    Next
    Return lstFiltered
  End Function

  '#######################################################################
  ' Form Load
  '#######################################################################
  Private Async Sub frmPopupShopifyPick_Load(sender As Object, e As EventArgs) Handles Me.Load
    g_objDisplayManager.CheckFormBounds(Me)
    ' The form stays disabled unless loading succeeds; on failure the error is shown and the form
    ' closes with a Cancel result.
    Enabled = False

    Try
      Using scConnection As New SqlConnection(g_strConnectionString)
        Await scConnection.OpenAsync()
        ' Passing Nothing makes Populate show only incomplete picks.
        Await Populate(scConnection, Nothing)
        scConnection.Close()
      End Using
      Enabled = True
    Catch ex As Exception
      Log.LogError("Error loading Shopify order picks", ex)
      MessageBox.Show(Me, "There was an error loading picking orders." & vbNewLine & vbNewLine & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
      DialogResult = DialogResult.Cancel
      Close()
    End Try
  End Sub

  Private Async Sub butSearch_Click(sender As Object, e As EventArgs) Handles butSearch.Click
    Try
      ' Exit Sub inside this Try still runs the Finally block, so the form is re-enabled even when
      ' the search is cancelled.
      Enabled = False

      Using frmSearch As New frmPopupShopifyPickSearch
        frmSearch.Filter = m_spfFilter
        ' A cancelled search leaves both the stored filter and the grid unchanged.
        If frmSearch.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
        m_spfFilter = frmSearch.Filter
      End Using

      Using scConnection As New SqlConnection(g_strConnectionString)
        Await scConnection.OpenAsync()
        ' A filter replaces the unpicked-only default, so a filter whose Fulfilled is Nothing also
        ' lists completed picks.
        Await Populate(scConnection, m_spfFilter)
        scConnection.Close()
      End Using
    Catch ex As Exception
      Log.LogError("Error searching Shopify order picks", ex)
      MessageBox.Show(Me, "There was an error filtering picking orders." & vbNewLine & vbNewLine & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
    Finally
      Enabled = True
    End Try
  End Sub

  Private Async Sub butPrint_Click(sender As Object, e As EventArgs) Handles butPrint.Click
    Try
      Enabled = False
      ' An early exit still passes through Finally and re-enables the form.
      If SelectedRow Is Nothing Then Exit Sub

      Using scConnection As New SqlConnection(g_strConnectionString)
        Await scConnection.OpenAsync()
        ' The pick's items are loaded fresh from the database for each print rather than taken
        ' from the grid row.
        Dim lstItems As List(Of DbPcsPosShopifyOrderPickItem) = Await DbPcsPosShopifyOrderPickItem.LoadByOrderPickIDAsync(SelectedRow.Pick.OrderPickID, scConnection, Nothing)
        PrintPickingSlip(scConnection, SelectedRow.Pick, lstItems, Me)
        scConnection.Close()
      End Using
    Catch ex As Exception
      Log.LogError("Error printing Shopify order pick docket", ex)
      MessageBox.Show(Me, "There was a problem printing the picking slip." & vbNewLine & vbNewLine & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
    Finally
      Enabled = True
    End Try
  End Sub

  Private Async Sub butComplete_Click(sender As Object, e As EventArgs) Handles butComplete.Click
    ' Disabling happens before the Try, and Finally re-enables the form on every exit path,
    ' including the early Exit Sub.
    Enabled = False
    Try
      'Get selected order
      Dim psopOrder As DbPcsPosShopifyOrderPick = SelectedRow?.Pick
      If psopOrder Is Nothing Then Exit Sub

      'Kick off the tender process
      Dim blnSuccess As Boolean = Await TenderOrder(psopOrder)

      'Mark the order picked
      If blnSuccess Then
        ' TenderOrder has already saved the SaleID on this pick, and this second save records the
        ' complete flag.
        psopOrder.OrderPickComplete = True
        Using scConnection As New SqlConnection(g_strConnectionString)
          Await scConnection.OpenAsync()
          Await psopOrder.SaveAsync(scConnection, Nothing)
          scConnection.Close()
        End Using

        'Remove from list since it's done with
        Dim dmRow As DisplayModel = SelectedRow
        ' SelectedRow is cleared before the row is removed so the buttons are disabled; a
        ' following selection event or click then selects whichever row remains.
        SelectedRow = Nothing
        m_blOrders.Remove(dmRow)
      End If
    Catch ex As Exception
      Log.LogError("Error completing Shopify order pick", ex)
      MessageBox.Show(Me, "There was a problem completing the selected order." & vbNewLine & vbNewLine & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
    Finally
      Enabled = True
    End Try
  End Sub


  '#######################################################################
  ' Populate
  '#######################################################################
  Private Async Function Populate(scConnection As SqlConnection, Optional spfFilter As ShopifyPickFilter = Nothing) As Task
    'Loop over orders created after prescribed day limit (today minus n days) - Load them
    Dim lstOrders As List(Of DbPcsPosShopifyOrderPick) = Await DbPcsPosShopifyOrderPick.LoadAllAfterAsync(Date.Now.AddDays(-Config.ShopifyPickingDaysLimit), scConnection, Nothing)

    'If no filter is set, then filter to those unfulfilled otherwise use the filter
    If spfFilter Is Nothing Then
      lstOrders = FilterToUnpicked(lstOrders)
    Else
      lstOrders = spfFilter.Apply(lstOrders)
    End If

    'Load into our table, sorted by Created On date (OrderDate being the Shopify created date)
    m_blOrders = New BindingList(Of DisplayModel)((From psopPick In lstOrders Order By psopPick.OrderPickCreated Select New DisplayModel(psopPick)).ToList)
    SelectedRow = Nothing
    dgvOrders.DataSource = m_blOrders
  End Function

  '#######################################################################
  ' Tender
  '#######################################################################
  Private Async Function TenderOrder(psopOrder As DbPcsPosShopifyOrderPick) As Task(Of Boolean)
    Dim blnTenderedSuccessfully As Boolean
    Dim objTrace As New modPerformance.TraceObject()
    Dim salSale As Sale = Nothing
    Dim objSurchargeProduct As Product = Nothing
    Dim blnSaleCompleted As Boolean
    Try
      'Clear cache and refresh - this is a significant time where this has failed in the past
      Cache.Refresh()

      Dim liCounter As Integer
      Using scConnection As New SqlConnection(g_strConnectionString)
        Await scConnection.OpenAsync()

        'Load order items
        Dim lstOrderItems As List(Of DbPcsPosShopifyOrderPickItem) = Await DbPcsPosShopifyOrderPickItem.LoadByOrderPickIDAsync(psopOrder.OrderPickID, scConnection, Nothing)

        '1. FIRST, create sale in the database
        salSale = Sale.Create(1, 1, 1, String.Empty)

        liCounter = 1
        For Each psoiOrderItem In lstOrderItems
          'Get product unless we're ordering nothing
          Dim prodProduct As Product = Cache.GetProductByCode(psoiOrderItem.ProductCode)
          ' A product missing from the cache aborts the whole tender before the sale is saved.
          If prodProduct Is Nothing Then
            Throw New ApplicationException($"Shopify order product ""{psoiOrderItem.ProductCode}"" was not found on the POS.")
          End If

          'Add sale line
          Dim slNewRow As New SaleLine(liCounter, prodProduct.ProductCode, prodProduct.Barcode, psoiOrderItem.OrderPickItemWeight, psoiOrderItem.OrderPickItemQuantity, prodProduct.Description, psoiOrderItem.OrderPickItemWeightBased, prodProduct.ProductCostPrice, psoiOrderItem.OrderPickItemUnitPriceIncTax, psoiOrderItem.OrderPickItemTaxable, False)
          salSale.SaleLines.Add(slNewRow)
          liCounter += 1
        Next

        ' Add delivery product to the order (if the shipping charge is more than 0)
        If psopOrder.OrderPickShippingTotalIncTax > 0 Then
          Dim strShopifyShippingPLU As String = Config.ShopifyShippingPLU
          Dim objShopifyShippingProduct As Product = Cache.GetProductByCode(strShopifyShippingPLU)
          If objShopifyShippingProduct Is Nothing Then
            Throw New ApplicationException($"Shopify shipping charge product ""{strShopifyShippingPLU}"" was not found on the POS.")
          End If

          'Add sale line
          Dim slNewRow As New SaleLine(liCounter, objShopifyShippingProduct.ProductCode, objShopifyShippingProduct.Barcode, 0, 1, objShopifyShippingProduct.Description, False, psopOrder.OrderPickShippingTotalIncTax, psopOrder.OrderPickShippingTotalIncTax, psopOrder.OrderPickShippingTotalTax > 0, False)
          salSale.SaleLines.Add(slNewRow)
          liCounter += 1
        End If

        'Save sale in separate transaction from tender to allow a separate view on the order
        salSale.Save(scConnection)
        scConnection.Close()
      End Using

      ApplicationMessager.OnSaleInPayment(salSale.SaleID, salSale.GrandTotalIncTax)

      '2. Second, open the tender form
      Using ftTender As New frmPopupTender(salSale.GrandTotalIncTax, salSale.SaleID)

        '3. If completed, complete the sale in the database otherwise exit
        Select Case ftTender.ShowDialog(g_objDisplayManager.PrimaryForm)
          Case Windows.Forms.DialogResult.OK
            'Get payment list and surcharge list
            Dim dicPayments As Dictionary(Of Long, Decimal) = ftTender.GetPaymentList()
            Dim surcharge As frmPopupTender.Surcharge() = ftTender.GetSurcharges()

            Using scConnection As New SqlConnection(g_strConnectionString)
              scConnection.Open()

              'Save any surcharge rows
              If surcharge IsNot Nothing AndAlso surcharge.Length > 0 Then
                ' Surcharge lines are added only when a surcharge product code is configured and
                ' present in the cache; otherwise none are added, but the payments are still
                ' saved.
                If Not String.IsNullOrEmpty(Config.SurchargeProductPLU) AndAlso Cache.ProductsByCode.ContainsKey(Config.SurchargeProductPLU) Then
                  objSurchargeProduct = Cache.ProductsByCode.Item(Config.SurchargeProductPLU)
                End If

                ' Only create row and save if we have a product to represent the surcharge amount
                If objSurchargeProduct IsNot Nothing Then

                  For Each srChargeItem As frmPopupTender.Surcharge In surcharge
                    ' Each surcharge line has a cost of 0, its own description, the surcharge
                    ' amount as its price, and is not taxable.
                    Dim slSurchargeRow As New SaleLine(liCounter, objSurchargeProduct.ProductCode, objSurchargeProduct.Barcode, 0, 1, srChargeItem.Description, False, 0, srChargeItem.Amount, False, False)
                    slSurchargeRow.IsSurchargeRow = True
                    salSale.SaleLines.Add(slSurchargeRow)
                    liCounter += 1
                  Next

                  ' now we have built up the list so save it
                  salSale.Save(scConnection)
                End If
              End If

              ' The order is payments, then completion, then stock; blnSaleCompleted is set only
              ' after all three succeed, so a failure in any of them lets the Catch block cancel
              ' the sale.
              SavePaymentInfo(salSale.SaleID, dicPayments, scConnection)
              CompleteSale(salSale.SaleID, scConnection)
              MarkItemsAsSoldAndReduceStock(salSale.SaleID, scConnection, Nothing)
              blnSaleCompleted = True
              scConnection.Close()
            End Using

            ApplicationMessager.OnSaleComplete(salSale.SaleID, ftTender.Total, ftTender.Paid, ftTender.CashOut, ftTender.Change)

            'Update the Shopify order pick record
            psopOrder.SaleID = salSale.SaleID
            Using scConnection As New SqlConnection(g_strConnectionString)
              Await scConnection.OpenAsync()
              Await psopOrder.SaveAsync(scConnection, Nothing)
              scConnection.Close()
            End Using

            '4. Last print the receipt and show the change popup if required
            If Config.ReceiptMethod = ReceiptMethodEnum.Basic Then
              PrintReceipt(salSale.SaleID, Me, False, Nothing, Nothing)
            Else
              Using frmPopupReceipt As New frmPopupReceipt
                frmPopupReceipt.SaleID = salSale.SaleID
                frmPopupReceipt.Reprint = True
                frmPopupReceipt.ShowDialog(g_objDisplayManager.PrimaryForm)
              End Using
            End If

            ApplicationMessager.OnSaleIdle()

            'Show change amount (if any) on secondary
            If ftTender.Change > 0 Then
              ' The change popup appears only when change is due.
              Using frm As New frmPopupCashDisplay("Change", ftTender.Change)
                frm.ShowDialog(g_objDisplayManager.PrimaryForm)
              End Using
            End If

            'Flag success
            blnTenderedSuccessfully = True
          Case Else
            ' Any result other than OK cancels the already saved sale.
            CancelSale(salSale.SaleID)
            ApplicationMessager.OnSalePaymentCancelled(salSale.SaleID)
            blnTenderedSuccessfully = False
        End Select
      End Using
    Catch ex As Exception
      objTrace.Exception(ex)

      'If the sale was created and not completed cancel it
      If salSale IsNot Nothing AndAlso salSale.SaleID > 0 AndAlso Not blnSaleCompleted Then
        Try
          CancelSale(salSale.SaleID)
        Catch
        End Try
      End If

      ' The original exception is rethrown with its stack intact, so the caller's handler shows
      ' it.
      Throw

    Finally
      ' The trace object is disposed on every path, whether the tender succeeds, is cancelled or
      ' throws.
      objTrace?.Dispose()
    End Try

    'Return payment completed
    Return blnTenderedSuccessfully
  End Function

End Class
