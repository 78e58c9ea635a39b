Imports System.Data.SqlClient

Public Class frmSecondaryInPayment


    Private m_dtSalesProducts As DataTable
    Private m_lngSaleID As Long
    Private m_dtSaleLines As dsSaleEntry.dtSaleLinesDataTable
    Private WithEvents m_amMessenger As ApplicationMessager

#Region "Sub newthe items"
    Sub New(lngSaleID As Long, decTotal As Decimal)
        Using New TraceObject()
            ' This call is required by the Windows Form Designer.
            InitializeComponent()
            m_lngSaleID = lngSaleID
            ' "C2" uses the current culture's currency format with two decimals, so 12.5 shows as
            ' "$12.50" under en-US.
            lblTotal.Text = decTotal.ToString("C2")
        End Using
    End Sub
#End Region

#Region "frm Load Event"
    ''' <summary>
    ''' Handles the Load event of the frm control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
    Private Sub frmSecondaryInPayment_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        ' The table must exist before PopulateItems runs, because PopulateItems clears and fills
        ' it.
        m_dtSaleLines = New dsSaleEntry.dtSaleLinesDataTable()
        PopulateItems(m_lngSaleID)

        ' Bind only after the rows are loaded, so the display receives the full list at once.
        sdmSale.SaleLinesTable = m_dtSaleLines
        ' Assigning the WithEvents field connects the EftposBegin and EftposEnd handlers below, so
        ' card events reach this form only after it has loaded.
        m_amMessenger = New ApplicationMessager()
    End Sub
#End Region

#Region " Form Closing "
    ''' <summary>
    ''' Handles the Closing event of the Form control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.ComponentModel.CancelEventArgs"/> instance containing the event data.</param>
    Private Sub frmSecondaryInPayment_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Clearing the WithEvents field disconnects its handlers, so no card event can touch the
        ' panel once the form is closing.
        m_amMessenger = Nothing
    End Sub
#End Region

#Region " Messager events handlers "
    Private Sub m_amMessenger_EftposBegin(decSale As Decimal, decCash As Decimal) Handles m_amMessenger.EftposBegin
        ' The panel is hidden in the designer and shown only between EftposBegin and EftposEnd.
        cedEftpos.Visible = True
    End Sub
    Private Sub m_amMessenger_EftposEnd() Handles m_amMessenger.EftposEnd
        cedEftpos.Visible = False
    End Sub
#End Region

    Private Sub PopulateItems(lngSaleID As Long)
        Try
            Dim pricing As Pricing = New Pricing(Config.TaxRate)
            Dim lstDbCustSaleItems As List(Of DbCustSaleItem)
            Using sqlConn As New SqlConnection(g_strConnectionString)
                sqlConn.Open()
                lstDbCustSaleItems = DbCustSaleItem.LoadBySaleID(lngSaleID, sqlConn)

                sqlConn.Close()
            End Using

            ' Rows are cleared before refilling, and the Catch clears them again, so a failed load
            ' shows an empty list rather than a partial one.
            m_dtSaleLines.Rows.Clear()
            If lstDbCustSaleItems.Count > 0 Then
                For Each objSaleItem As DbCustSaleItem In lstDbCustSaleItems
                    ' One Pricing object is reused for every item; each pass sets that item's
                    ' details and unit price before the line price is read.
                    pricing.UpdateProductDetails(objSaleItem.fldSaleProductQuantity, objSaleItem.fldSaleProductWeight, objSaleItem.fldSaleProductWeightBased.GetValueOrDefault(), objSaleItem.fldProductTax)
                    pricing.PricePerUnitIncTax = objSaleItem.fldSaleProductPricePerUnit

                    AddItem(objSaleItem.fldSaleProductID, objSaleItem.fldSaleProductQuantity, objSaleItem.fldSaleProductDescription, objSaleItem.fldSaleProductWeight, pricing.PricePerLineIncTax, pricing.PricePerUnitIncTax, objSaleItem.fldProductTax, objSaleItem.fldSaleProductWeightBased.GetValueOrDefault(), objSaleItem.fldSaleProductManualWeight.GetValueOrDefault(), objSaleItem.fldSaleProductManualPrice, objSaleItem.IsWeightCalculated.GetValueOrDefault(), objSaleItem.ParentSaleProductID)
                Next
            End If

        Catch ex As Exception
            m_dtSaleLines.Rows.Clear()
        End Try
    End Sub

#Region " SALE ITEM FUNCTIONS "
    ''' <summary>
    ''' Adds the item.
    ''' </summary>
    ''' <param name="intItemIndex">Index of the item.</param>
    ''' <param name="decQuantity">The quantity.</param>
    ''' <param name="strDescription">The description.</param>
    ''' <param name="decWeight">The weight.</param>
    ''' <param name="decPrice">The price.</param>
    ''' <param name="blnTaxable">if set to <c>true</c> [BLN taxable].</param>
    ''' <param name="blnWeightBased">if set to <c>true</c> [BLN weight based].</param>
    ''' <param name="blnManualWeight">if set to <c>true</c> [BLN manual weight].</param>
    ''' <param name="blnManualPrice">if set to <c>true</c> [BLN manual price].</param>
    ''' <param name="blnIsWeightCalculated">if set to <c>true</c> [BLN is weight calculated].</param>
    ''' <param name="intParentIndex">Index of the int parent.</param>
    Private Sub AddItem(intItemIndex As Integer, decQuantity As Decimal, strDescription As String, decWeight As Decimal, decPrice As Decimal, decPricePerItemIncTax As Decimal, blnTaxable As Boolean, blnWeightBased As Boolean, blnManualWeight As Boolean, blnManualPrice As Boolean, blnIsWeightCalculated As Boolean, intParentIndex As Integer?)
        Try


            Dim strItemDescription As String = strDescription

            If blnTaxable Then
                strItemDescription = "* " & strItemDescription
            End If

            If blnWeightBased Then
                ' When the price is manual or the weight is calculated, the weight is masked; with
                ' 3 weight decimal places this appends " (-.---kg)", and with 0 it appends "
                ' (-kg)".
                If blnManualPrice OrElse blnIsWeightCalculated Then
                    strItemDescription = strItemDescription & " (-" & IIf(Config.WeightDecimalPlaces > 0, "." & New String("-"c, Config.WeightDecimalPlaces), "") & "kg)"
                ElseIf blnManualWeight Then
                    ' A trailing * marks a manually entered weight; 1.25 with 3 places gives "
                    ' (1.250kg*)".
                    strItemDescription = strItemDescription & " (" & decWeight.ToString("N" & Config.WeightDecimalPlaces) & "kg*)"
                Else
                    strItemDescription = strItemDescription & " (" & decWeight.ToString("N" & Config.WeightDecimalPlaces) & "kg)"
                End If
            End If

            ' Any exception here is swallowed, so a bad item is left out while the rest of the
            ' sale still loads.
            SaleDisplayCreateRow(intItemIndex, decQuantity, strItemDescription, decWeight, decPrice, decPricePerItemIncTax, blnTaxable, blnWeightBased, blnManualWeight, blnManualPrice, blnIsWeightCalculated, intParentIndex)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Creates a sale line row and adds it to the sale lines table.
    ''' </summary>
    Private Function SaleDisplayCreateRow(intItemIndex As Integer, decQuantity As Decimal, strDescription As String, decWeight As Decimal, decPrice As Decimal, decPricePerItemIncTax As Decimal, blnTaxable As Boolean, blnWeightBased As Boolean, blnManualWeight As Boolean, blnManualPrice As Boolean, blnIsWeightCalculated As Boolean, intParentIndex As Integer?) As dsSaleEntry.dtSaleLinesRow
        Dim drwSaleLine As dsSaleEntry.dtSaleLinesRow = m_dtSaleLines.NewdtSaleLinesRow

        ' Index and ParentIndex both hold sale product IDs, which link child lines to their parent
        ' line.
        drwSaleLine.Index = intItemIndex
        drwSaleLine.ProductCode = String.Empty
        drwSaleLine.Description = strDescription
        drwSaleLine.WeightBased = blnWeightBased
        drwSaleLine.Taxable = blnTaxable
        drwSaleLine.Quantity = decQuantity
        drwSaleLine.Weight = decWeight

        drwSaleLine.PricePerItem = decPricePerItemIncTax
        drwSaleLine.PriceTotal = decPrice
        ' The line price fills both totals.
        drwSaleLine.GrandTotal = decPrice
        drwSaleLine.ManualWeight = blnManualWeight
        drwSaleLine.ManualPrice = blnManualPrice
        drwSaleLine.IsWeightCalculated = blnIsWeightCalculated
        drwSaleLine.IsPriceBreak = False
        drwSaleLine.IsSurchargeRow = False
        drwSaleLine.IsDiscountable = True
        If intParentIndex.HasValue Then
            drwSaleLine.ParentIndex = intParentIndex.Value
        Else
            drwSaleLine.SetParentIndexNull()

        End If
        ' These rows are only displayed, so the sale, cached unit price and cost fields keep fixed
        ' values.
        drwSaleLine.SaleID = 0
        'Cache Prices - PricePerUnit to allow affirmation of pricing
        drwSaleLine.PricePerUnitIncTax = 0
        'Track Cost Price For reporting/audit purposes
        drwSaleLine.CostPrice = 0
        drwSaleLine.IsPriceBreak = False

        m_dtSaleLines.AdddtSaleLinesRow(drwSaleLine)
        Return drwSaleLine
    End Function

#End Region
End Class
