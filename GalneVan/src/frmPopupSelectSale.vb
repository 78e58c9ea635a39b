' Lets the user choose a completed sale, either by browsing one day's sales in a grid or by
' scanning a sale number. Load reads operator names from the database and customer names from the
' cache, sets the date to today with change events suppressed, fills the sales grid once and then
' starts the scan receiver. Changing the date reloads the sales grid. Selecting a row records its
' sale number and fills the items grid. The caller reads SaleID after the dialog closes; it is -1
' until a row is selected or a sale is scanned, and it returns to -1 whenever the sales list
' reloads.
Imports System.ComponentModel
Imports System.Data.SqlClient

Public Class frmPopupSelectSale

    ''' <summary>
    ''' Holds -1 while no sale is chosen. It is set by row selection or a successful scan and reset
    ''' by PopulateSales.
    ''' </summary>
    Private m_lngSaleID As Long = -1
    ''' <summary>
    ''' Declared WithEvents so that m_srScan_OnScanEvent is wired to each new instance. It is
    ''' created at the end of Load and disposed in Closing.
    ''' </summary>
    Private WithEvents m_srScan As ScanReceiver
    Public ReadOnly Property SaleID As Long
        Get
            Return m_lngSaleID
        End Get
    End Property
    Private m_dicOperators As Dictionary(Of Integer, String)
    Private m_dicCustomers As Dictionary(Of Long, String)
    ''' <summary>
    ''' While True, dtpDate_ValueChanged returns at once, so setting the date in Load does not
    ''' reload the sales before the explicit PopulateSales call that follows it.
    ''' </summary>
    Private m_blnIgnoreEvents As Boolean

    Private Sub frmPopupSelectSale_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Using Trace As New TraceObject

            ' check form bounds
            g_objDisplayManager.CheckFormBounds(Me)

            ' load operators
            Using cn As New SqlConnection(g_strConnectionString)
                cn.Open()
                ' Operators are read once per dialog and keyed by operator code. PopulateSales
                ' looks up display names here.
                m_dicOperators = DbPcsOperator.GetDictionary(cn, Nothing)
                cn.Close()
            End Using

            ' load customers
            m_dicCustomers = LoadCustomerDictionary()

            ' set date to today
            m_blnIgnoreEvents = True
            dtpDate.Value = Today
            m_blnIgnoreEvents = False

            ' populate sales
            PopulateSales()

            ' update form state
            Me.UpdateFormState()

            ' create the scan receiver
            m_srScan = New ScanReceiver
            ' Enabled only after both grids and the button state are set up, so scans are received
            ' only from this point on.
            m_srScan.Enabled = True
        End Using

    End Sub

    Private Sub frmPopupSelectSale_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing

        ' kill scanreceiver
        If m_srScan IsNot Nothing Then
            ' Runs however the dialog closes, whether through a scan, OK or cancel.
            m_srScan.Dispose()
            m_srScan = Nothing
        End If

    End Sub

    Private Sub m_srScan_OnScanEvent(sender As Object, e As modPosEventArgs.ScannerEventArgs) Handles m_srScan.OnScanEvent

        Dim lngID As Long

        ' Scans that are not numeric are ignored. A number with no matching sale, or whose sale is
        ' not complete, is also ignored, and the dialog stays open.
        If Long.TryParse(e.ScannerData, lngID) Then
            ' has long integer value - see if it is a Sale ID
            Using cn As New SqlConnection(g_strConnectionString)
                cn.Open()
                Dim dbSale As DbPcsSale = DbPcsSale.LoadByID(lngID, cn, Nothing)
                ' If LoadByID returns Nothing, the null-conditional yields Nothing, which the If
                ' treats as False. A null fldSaleComplete also counts as not complete.
                If dbSale?.fldSaleComplete.GetValueOrDefault Then
                    m_lngSaleID = lngID
                    Me.DialogResult = DialogResult.OK
                    Me.Close()
                End If
                cn.Close()
            End Using
        End If

    End Sub

    Private Sub butPrev_Click(sender As Object, e As EventArgs) Handles butPrev.Click
        ' Setting Value raises ValueChanged, which reloads the sales for the new day. The same
        ' happens in butNext_Click.
        dtpDate.Value = dtpDate.Value.AddDays(-1)
    End Sub

    Private Sub butNext_Click(sender As Object, e As EventArgs) Handles butNext.Click
        dtpDate.Value = dtpDate.Value.AddDays(1)
    End Sub

    Private Sub dtpDate_ValueChanged(sender As Object, e As EventArgs) Handles dtpDate.ValueChanged
        If m_blnIgnoreEvents Then Exit Sub
        Using New TraceObject
            PopulateSales()
            UpdateFormState()
        End Using
    End Sub

    Private Sub dgvSales_RowStateChanged(sender As Object, e As DataGridViewRowStateChangedEventArgs) Handles dgvSales.RowStateChanged

        Using Trace As New TraceObject

            ' Bitwise test of the flag set. Only selection changes get through; a deselection
            ' refreshes the button but keeps the previous m_lngSaleID.
            If e.StateChanged And DataGridViewElementStates.Selected Then
                If e.Row.Selected Then
                    ' m_lngSaleID follows the most recently selected row, so with multiple
                    ' selection the last row to become selected wins.
                    m_lngSaleID = CLng(e.Row.Cells("SaleNo").Value)
                    PopulateSaleItems(m_lngSaleID)
                End If
                UpdateFormState()
            End If

        End Using

    End Sub


    Private Sub PopulateSales()

        Using Trace As New TraceObject

            Try

                ' clear selection
                m_lngSaleID = -1
                dgvSales.Rows.Clear()
                dgvItems.Rows.Clear()

                ' load sales
                Dim lstSales As List(Of DbPcsSale)
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    ' Sales are sorted newest first, so the latest sale of the day is the top row.
                    lstSales = DbPcsSale.LoadSalesForDay(dtpDate.Value, cn, Nothing).OrderByDescending(Function(s) s.fldSaleDateTime).ToList
                    cn.Close()
                End Using

                ' populate sales
                Dim strOperator As String
                Dim strCustomer As String
                For Each dbSale In lstSales

                    ' Sales with no operator code are skipped entirely and never appear in the
                    ' grid.
                    If Not dbSale.fldOperatorCode Is Nothing Then

                        If m_dicOperators.ContainsKey(dbSale.fldOperatorCode) Then
                            strOperator = m_dicOperators(dbSale.fldOperatorCode)
                        Else
                            ' An operator code missing from the dictionary is shown as the raw
                            ' code.
                            strOperator = dbSale.fldOperatorCode
                        End If
                        ' get customer name (customer 1 is the default customer)
                        If dbSale.fldCustomerID = 1 Then
                            strCustomer = String.Empty
                        Else
                            If m_dicCustomers.ContainsKey(dbSale.fldCustomerID) Then
                                strCustomer = m_dicCustomers(dbSale.fldCustomerID)
                            Else
                                ' A customer missing from the cache is shown as its numeric ID.
                                strCustomer = dbSale.fldCustomerID
                            End If
                        End If
                        ' add row
                        dgvSales.Rows.Add({
                                          dbSale.fldSaleID,
                                          dbSale.fldSaleDateTime,
                                          dbSale.fldSaleComputerName,
                                          strOperator,
                                          strCustomer,
                                          dbSale.fldSaleInvoiceNumber,
                                          dbSale.fldSaleGrandTotalEx
                                          })

                    End If

                Next

            Catch ex As Exception
                ' A failure is logged and swallowed. The grid keeps whatever rows were added
                ' before the error, and m_lngSaleID stays -1.
                Trace.Exception(ex)
            End Try

        End Using

    End Sub

    Private Sub PopulateSaleItems(lngSaleID As Long)

        Using New TraceObject

            ' create pricing object
            Dim objPricing As New Pricing(Config.TaxRate)

            ' load sale items
            If lngSaleID >= 0 Then

                ' For a negative ID, the items grid is left as it is.
                Dim lstSaleItems As List(Of DbCustSaleItem)
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    lstSaleItems = DbCustSaleItem.LoadBySaleID(lngSaleID, cn)
                    cn.Close()
                End Using

                ' clear rows
                dgvItems.Rows.Clear()

                ' populate
                For Each dbSaleItem In lstSaleItems
                    ' update pricing object
                    objPricing.UpdateProductDetails(dbSaleItem.fldSaleProductQuantity,
                                                    dbSaleItem.fldSaleProductWeight,
                                                    dbSaleItem.fldSaleProductWeightBased.GetValueOrDefault,
                                                    dbSaleItem.fldProductTax)
                    ' One Pricing object is reused for every line. UpdateProductDetails must run
                    ' before the unit price is assigned, so that PricePerLineIncTax reflects this
                    ' line's quantity, weight and tax.
                    objPricing.PricePerUnitIncTax = dbSaleItem.fldSaleProductPricePerUnit.Value
                    ' add row
                    dgvItems.Rows.Add({
                                      dbSaleItem.fldSaleProductID,
                                      dbSaleItem.fldSaleProductCode,
                                      dbSaleItem.fldSaleProductDescription,
                                      dbSaleItem.fldSaleProductQuantity,
                                      dbSaleItem.fldSaleProductWeight,
                                      objPricing.PricePerLineIncTax
                                      })
                Next
            End If
        End Using

    End Sub

    Private Sub UpdateFormState()
        Using New TraceObject
            ' OK is enabled whenever any row or any cell is selected.
            butOK.Enabled = (dgvSales.SelectedRows.Count > 0) Or (dgvSales.SelectedCells.Count > 0)
        End Using
    End Sub

    Private Function LoadCustomerDictionary() As Dictionary(Of Long, String)

        Dim dicReturn As New Dictionary(Of Long, String)
        For Each dbCustomer In Cache.Customers
            ' Add throws if the cache holds two customers with the same ID, which would make the
            ' form's Load fail.
            dicReturn.Add(dbCustomer.fldCustomerID, dbCustomer.fldCustomerName)
        Next
        Return dicReturn

    End Function

End Class
