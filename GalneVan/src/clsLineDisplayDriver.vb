''' <summary>
''' Drives the customer line display from the application's events: the greeting while the till
''' is idle, each item as it is added or changed, the total in payment and the change at the end.
''' Made by Main once the devices are open; Dispose detaches it and clears the display.
''' </summary>
Public Class clsLineDisplayDriver
    Implements IDisposable

    ''' <summary>
    ''' Guards Dispose so the handlers are removed and the display cleared only on the first call;
    ''' any later call does nothing.
    ''' </summary>
    Private m_blnDisposed As Boolean

    Public Sub New()
        ' Attaching to events reached through ApplicationMessager keeps this instance referenced
        ' by those events until Dispose removes the handlers. Without Dispose, it stays subscribed
        ' and keeps writing to the display.
        AddHandler ApplicationMessager.ApplicationStartup, AddressOf ShowGreeting
        ' Startup and idle share one handler, so both show the same configured greeting text.
        AddHandler ApplicationMessager.SaleIdle, AddressOf ShowGreeting
        AddHandler ApplicationMessager.SaleCancelled, AddressOf SaleCancelled
        AddHandler ApplicationMessager.SaleItemAdded, AddressOf SaleItemAdded
        AddHandler ApplicationMessager.SaleItemUpdated, AddressOf SaleItemUpdated
        AddHandler ApplicationMessager.SaleInPayment, AddressOf SaleInPayment
        AddHandler ApplicationMessager.SaleComplete, AddressOf SaleComplete
    End Sub

    Private Sub ShowGreeting()
        PosHardware.DisplayShowGreetingText(Config.LineDisplayGreetingText)
    End Sub

    Private Sub SaleCancelled(lngSaleID As Long)
        ' A cancelled sale goes straight back to the greeting, and the sale ID is not used.
        ShowGreeting()
    End Sub

    Private Sub SaleItemAdded(lngSaleID As Long, intLineID As Integer, strBarcode As String, strDescription As String,
                              blnWeightBased As Boolean, blnTaxable As Boolean, decQuantity As Decimal, decWeight As Decimal,
                              decPricePerUnitIncTax As Decimal, decTaxPerItem As Decimal, decPriceTotalExTax As Decimal, decTaxTotal As Decimal,
                              decLineTotal As Decimal, blnManualWeight As Boolean, blnManualPrice As Boolean, blnIsWeightCalculated As Boolean,
                              strNotes As String, blnNeedNotify As Boolean, intParentIndex As Integer?, blnIsSpecial As Boolean)
        ' Only quantity, weight, description, unit price and the weight and manual flags reach the
        ' display. Line totals, tax, notes and the parent index are ignored.
        PosHardware.DisplayShowProduct(decQuantity, decWeight, strDescription, decPricePerUnitIncTax, blnWeightBased, blnManualWeight, blnManualPrice, blnIsWeightCalculated)
    End Sub

    Private Sub SaleItemUpdated(lngSaleID As Long, intLineID As Integer, intNewLineID As Integer, strBarcode As String, strDescription As String,
                                blnWeightBased As Boolean, blnTaxable As Boolean, decQuantity As Decimal, decWeight As Decimal,
                                decPricePerUnitIncTax As Decimal, decTaxPerItem As Decimal, decPriceTotalExTax As Decimal, decTaxTotal As Decimal,
                                decLineTotal As Decimal, blnManualWeight As Boolean, blnManualPrice As Boolean, blnIsWeightCalculated As Boolean,
                                strNotes As String, blnNeedNotify As Boolean, intParentIndex As Integer?, blnIsSpecial As Boolean)
        ' An updated line is shown exactly like a new one, so the display always holds the most
        ' recently touched line rather than the whole sale.
        PosHardware.DisplayShowProduct(decQuantity, decWeight, strDescription, decPricePerUnitIncTax, blnWeightBased, blnManualWeight, blnManualPrice, blnIsWeightCalculated)
    End Sub

    Private Sub SaleInPayment(lngSaleID As Long, decTotal As Decimal)
        ' Shows the sale total under the fixed label "Total".
        PosHardware.DisplayShowTotal("Total", decTotal)
    End Sub

    Private Sub SaleComplete(lngSaleID As Long, decTotal As Decimal, decPaid As Decimal, decCashOut As Decimal, decChange As Decimal)
        ' Only the change amount is shown; the amount paid and the cash-out are ignored.
        PosHardware.DisplayShowTotal("Change", decChange)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not m_blnDisposed Then
            ' Each RemoveHandler must name the same event and method as its AddHandler in New, or
            ' that subscription survives disposal.
            RemoveHandler ApplicationMessager.ApplicationStartup, AddressOf ShowGreeting
            RemoveHandler ApplicationMessager.SaleIdle, AddressOf ShowGreeting
            RemoveHandler ApplicationMessager.SaleCancelled, AddressOf SaleCancelled
            RemoveHandler ApplicationMessager.SaleItemAdded, AddressOf SaleItemAdded
            RemoveHandler ApplicationMessager.SaleItemUpdated, AddressOf SaleItemUpdated
            RemoveHandler ApplicationMessager.SaleInPayment, AddressOf SaleInPayment
            RemoveHandler ApplicationMessager.SaleComplete, AddressOf SaleComplete
            ' The display is cleared after every handler is removed, so no later sale event can
            ' repaint it.
            PosHardware.DisplayClear()
            m_blnDisposed = True
        End If
    End Sub
End Class
