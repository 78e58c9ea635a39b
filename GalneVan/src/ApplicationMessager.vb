' Serves as a process-wide message hub. Code that changes state calls a Shared On method, and
' listeners subscribe to the matching Shared event with AddHandler, so neither side needs a
' reference to the other. Every On method runs its handlers synchronously on the calling thread
' inside a Try whose Catch discards the exception, so raising never throws back to the caller.
' ApplicationStartup, SaleComplete, EftposSuccess and SafeDrop go through InvokeEachHandler, which
' isolates each listener and reports its failure through ApplicationError. The other events use
' plain RaiseEvent.
Option Strict On
Option Explicit On
Option Infer Off


''' <summary>
''' Every member is Shared, so each event has exactly one subscriber list for the whole process. A
''' Shared event holds a strong reference to each handler's target, so a subscribing object stays
''' reachable until it calls RemoveHandler.
''' </summary>
Public Class ApplicationMessager

    ''' <summary>
    ''' Each event is declared with its parameters inline. VB therefore generates a delegate type
    ''' named after the event plus EventHandler, and a hidden Shared field named after the event
    ''' plus Event. InvokeEachHandler's callers read and cast those generated names.
    ''' </summary>
    Public Shared Event ApplicationStartup()
    Public Shared Event ApplicationShutdown()
    ''' <summary>
    ''' Besides direct callers of OnApplicationError, this event also receives the exceptions that
    ''' InvokeEachHandler catches from listeners of the four isolated events.
    ''' </summary>
    Public Shared Event ApplicationError(ex As Exception)

    Public Shared Event ShiftOpen(lngShiftID As Long)
    Public Shared Event ShiftEnd(lngShiftID As Long)

    Public Shared Event ScreenLock()
    Public Shared Event ScreenUnlock()

    Public Shared Event OperatorLogon()
    Public Shared Event OperatorLogoff()

    Public Shared Event SaleIdle()
    Public Shared Event SaleBegin(lngSaleID As Long)
    Public Shared Event SaleCancelled(lngSaleID As Long)
    Public Shared Event SaleInPayment(lngSaleID As Long, decTotal As Decimal)
    Public Shared Event SaleInLoyaltyApp(blnIsEarn As Boolean, strToken As String, decDollarTotal As Decimal, decPoints As Decimal)
    Public Shared Event SalePaymentCancelled(lngSaleID As Long)
    Public Shared Event SaleSuspend(lngSaleID As Long)
    Public Shared Event SaleResume(lngSaleID As Long)
    Public Shared Event SaleComplete(lngSaleID As Long, decTotal As Decimal, decPaid As Decimal, decCashOut As Decimal, decChange As Decimal)

    Public Shared Event LoyaltyCardSelected(lngSaleID As Long, plcCard As PosLoyaltyCard, blnNeedNotify As Boolean)
    Public Shared Event LoyaltyCardNotFound(lngSaleID As Long)

    ''' <summary>
    ''' The twenty parameters include runs of Booleans and Decimals, so OnSaleItemAdded and every
    ''' handler must keep exactly this order. Swapping two same-typed arguments compiles without any
    ''' warning.
    ''' </summary>
    Public Shared Event SaleItemAdded(lngSaleID As Long, intLineID As Integer, strBarcode As String, strDescription As String,
                                      blnWeightBased As Boolean, blnTaxable As Boolean, decQuantity As Decimal, decWeight As Decimal,
                                      decPricePerUnitIncTax As Decimal, decTaxPerItem As Decimal, decPriceTotalExTax As Decimal, decTaxTotal As Decimal,
                                      decLineTotal As Decimal, blnManualWeight As Boolean, blnManualPrice As Boolean, blnIsWeightCalculated As Boolean,
                                      strNotes As String, blnNeedNotify As Boolean, intParentIndex As Integer?, blnIsSpecial As Boolean)

    ''' <summary>
    ''' This event carries both intLineID and intNewLineID, two Integers in a row that
    ''' OnSaleItemUpdated passes through unchanged. A swap there would compile silently. The rest of
    ''' the list mirrors SaleItemAdded and must stay in step with it.
    ''' </summary>
    Public Shared Event SaleItemUpdated(lngSaleID As Long, intLineID As Integer, intNewLineID As Integer, strBarcode As String, strDescription As String,
                                        blnWeightBased As Boolean, blnTaxable As Boolean, decQuantity As Decimal, decWeight As Decimal,
                                        decPricePerUnitIncTax As Decimal, decTaxPerItem As Decimal, decPriceTotalExTax As Decimal, decTaxTotal As Decimal,
                                        decLineTotal As Decimal, blnManualWeight As Boolean, blnManualPrice As Boolean, blnIsWeightCalculated As Boolean,
                                        strNotes As String, blnNeedNotify As Boolean, intParentIndex As Integer?, blnIsSpecial As Boolean)

    Public Shared Event SaleItemRemoved(lngSaleID As Long, intLineID As Integer)
    Public Shared Event SaleScanProductNotOnFile()

    Public Shared Event EftposBegin(decSale As Decimal, decCash As Decimal)
    ''' <summary>
    ''' Arrays are reference types, so every handler gets the same array instance. A handler that
    ''' writes into it changes what later handlers see.
    ''' </summary>
    Public Shared Event EftposPromptUpdated(astrPromptLines As String())
    Public Shared Event EftposSuccess(decSale As Decimal, decCash As Decimal)
    Public Shared Event EftposFailed(decSale As Decimal, decCash As Decimal, strErrorText As String)
    Public Shared Event EftposEnd()

    Public Shared Event SaleScaleStart(strProduct As String, blnWeightValid As Boolean, decWeight As Decimal, decTare As Decimal, decPriceUnit As Decimal, decPriceTotal As Decimal)
    Public Shared Event SaleScaleUpdate(strProduct As String, blnWeightValid As Boolean, decWeight As Decimal, decTare As Decimal, decPriceUnit As Decimal, decPriceTotal As Decimal)
    ''' <summary>
    ''' lngSaleID is nullable and is passed through as-is, so handlers must cope with Nothing.
    ''' </summary>
    Public Shared Event SaleScaleEnd(lngSaleID As Long?)
    Public Shared Event SafeDrop(lngShiftID As Long, decAmount As Decimal)

    Public Shared Event InputParseError()
    Public Shared Event InvalidInput()

    Public Shared Event AppConfigChanged()

    ''' <summary>
    ''' All handlers receive the same ScaleEventArgs instance that the caller passed in.
    ''' </summary>
    Public Shared Event ScaleGotWeight(e As ScaleEventArgs)

#Region "Raise"
    Public Shared Sub OnApplicationStartup()
        Try
            ' Most On methods below instead stop at the first handler that throws, and the Catch
            ' hides that from the caller.
            InvokeEachHandler(ApplicationStartupEvent, Sub(dlgHandler) DirectCast(dlgHandler, ApplicationStartupEventHandler).Invoke())
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Sub OnApplicationShutdown()
        Try
            ' Plain RaiseEvent is used here, so a throwing shutdown handler keeps the handlers
            ' after it from running, and the Catch hides that from the caller.
            RaiseEvent ApplicationShutdown()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs the handlers one at a time on the caller's thread, in the order they were added. If
    ''' one throws, it is passed to OnApplicationError and the handlers after it still run.
    ''' </summary>
    Private Shared Sub InvokeEachHandler(dlgList As [Delegate], actInvoke As Action(Of [Delegate]))
        ' When no handler is attached, the generated backing field is Nothing, so there is nothing
        ' to invoke.
        If dlgList Is Nothing Then Exit Sub
        ' GetInvocationList returns a snapshot array. AddHandler or RemoveHandler calls made by a
        ' handler during this loop only take effect on the next raise. Example: handlers A, B, C
        ' with B throwing gives A run, B's exception sent to ApplicationError, then C run. Plain
        ' RaiseEvent would stop after B.
        For Each dlgHandler As [Delegate] In dlgList.GetInvocationList()
            Try
                ' actInvoke does the cast to the concrete handler type and supplies the captured
                ' arguments. A wrong cast throws here and is reported like a listener failure.
                actInvoke(dlgHandler)
            Catch exListener As Exception
                ' OnApplicationError swallows anything its own handlers throw, so a failing error
                ' listener cannot break this loop.
                OnApplicationError(exListener)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' This method uses RaiseEvent rather than InvokeEachHandler. If it used InvokeEachHandler, a
    ''' throwing ApplicationError handler would feed its exception back into this method again and
    ''' again. As it stands, the first throwing error handler stops the rest.
    ''' </summary>
    Public Shared Sub OnApplicationError(ex As Exception)
        Try
            ' The untyped Catch discards every exception, and nothing is logged.
            RaiseEvent ApplicationError(ex)
        Catch
        End Try
    End Sub

    Public Shared Sub OnShiftOpen(lngShiftID As Long)
        Try
            RaiseEvent ShiftOpen(lngShiftID)
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Sub OnShiftEnd(lngShiftID As Long)
        Try
            RaiseEvent ShiftEnd(lngShiftID)
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Sub OnScreenLock()
        Try
            RaiseEvent ScreenLock()
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Sub OnScreenUnlock()
        Try
            RaiseEvent ScreenUnlock()
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Sub OnOperatorLogon()
        Try
            RaiseEvent OperatorLogon()
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Sub OnOperatorLogoff()
        Try
            RaiseEvent OperatorLogoff()
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Sub OnSaleIdle()
        Try
            RaiseEvent SaleIdle()
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Sub OnSaleBegin(lngSaleID As Long)
        Try
            RaiseEvent SaleBegin(lngSaleID)
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Sub OnSaleCancelled(lngSaleID As Long)
        Try
            RaiseEvent SaleCancelled(lngSaleID)
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Sub OnSaleInPayment(lngSaleID As Long, decTotal As Decimal)
        Try
            RaiseEvent SaleInPayment(lngSaleID, decTotal)
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Sub OnSaleInLoyaltyApp(blnIsEarn As Boolean, strToken As String, decDollarTotal As Decimal, decPoints As Decimal)
        Try
            RaiseEvent SaleInLoyaltyApp(blnIsEarn, strToken, decDollarTotal, decPoints)
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Sub OnSalePaymentCancelled(lngSaleID As Long)
        Try
            RaiseEvent SalePaymentCancelled(lngSaleID)
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Sub OnSaleSuspend(lngSaleID As Long)
        Try
            RaiseEvent SaleSuspend(lngSaleID)
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Sub OnSaleResume(lngSaleID As Long)
        Try
            RaiseEvent SaleResume(lngSaleID)
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Sub OnSaleComplete(lngSaleID As Long, decTotal As Decimal, decPaid As Decimal, decCashOut As Decimal, decChange As Decimal)
        Try
            ' The lambda captures the five arguments, so each SaleComplete handler receives
            ' identical values. One listener's failure cannot keep a later listener from seeing
            ' the completed sale.
            InvokeEachHandler(SaleCompleteEvent, Sub(dlgHandler) DirectCast(dlgHandler, SaleCompleteEventHandler).Invoke(lngSaleID, decTotal, decPaid, decCashOut, decChange))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' plcCard is one object reference shared by all handlers, so any change a handler makes to it
    ''' is visible to the handlers after it.
    ''' </summary>
    Public Shared Sub OnLoyaltyCardSelected(lngSaleID As Long, plcCard As PosLoyaltyCard, blnNeedNotify As Boolean)
        Try
            RaiseEvent LoyaltyCardSelected(lngSaleID, plcCard, blnNeedNotify)
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Sub OnLoyaltyCardNotFound(lngSaleID As Long)
        Try
            RaiseEvent LoyaltyCardNotFound(lngSaleID)
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Sub OnSaleItemAdded(lngSaleID As Long, intLineID As Integer, strBarcode As String, strDescription As String,
                                       blnWeightBased As Boolean, blnTaxable As Boolean, decQuantity As Decimal, decWeight As Decimal,
                                       decPricePerUnitIncTax As Decimal, decTaxPerItem As Decimal, decPriceTotalExTax As Decimal, decTaxTotal As Decimal,
                                       decLineTotal As Decimal, blnManualWeight As Boolean, blnManualPrice As Boolean, blnIsWeightCalculated As Boolean,
                                       strNotes As String, blnNeedNotify As Boolean, intParentIndex As Integer?, blnIsSpecial As Boolean)

        Try
            RaiseEvent SaleItemAdded(lngSaleID, intLineID, strBarcode, strDescription, blnWeightBased, blnTaxable, decQuantity, decWeight, decPricePerUnitIncTax, decTaxPerItem, decPriceTotalExTax, decTaxTotal, decLineTotal, blnManualWeight, blnManualPrice, blnIsWeightCalculated, strNotes, blnNeedNotify, intParentIndex, blnIsSpecial)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The arguments are forwarded positionally in the event's declared order. Keep the two
    ''' signatures and this call identical when adding or moving a parameter.
    ''' </summary>
    Public Shared Sub OnSaleItemUpdated(lngSaleID As Long, intLineID As Integer, intNewLineID As Integer, strBarcode As String, strDescription As String,
                                       blnWeightBased As Boolean, blnTaxable As Boolean, decQuantity As Decimal, decWeight As Decimal,
                                       decPricePerUnitIncTax As Decimal, decTaxPerItem As Decimal, decPriceTotalExTax As Decimal, decTaxTotal As Decimal,
                                       decLineTotal As Decimal, blnManualWeight As Boolean, blnManualPrice As Boolean, blnIsWeightCalculated As Boolean,
                                       strNotes As String, blnNeedNotify As Boolean, intParentIndex As Integer?, blnIsSpecial As Boolean)

        Try
            RaiseEvent SaleItemUpdated(lngSaleID, intLineID, intNewLineID, strBarcode, strDescription, blnWeightBased, blnTaxable, decQuantity, decWeight, decPricePerUnitIncTax, decTaxPerItem, decPriceTotalExTax, decTaxTotal, decLineTotal, blnManualWeight, blnManualPrice, blnIsWeightCalculated, strNotes, blnNeedNotify, intParentIndex, blnIsSpecial)
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Sub OnSaleItemRemoved(lngSaleID As Long, intLineID As Integer)
        Try
            RaiseEvent SaleItemRemoved(lngSaleID, intLineID)
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Sub OnSaleScanProductNotOnFile()
        Try
            RaiseEvent SaleScanProductNotOnFile()
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Sub OnEftposBegin(decSale As Decimal, decCash As Decimal)
        Try
            RaiseEvent EftposBegin(decSale, decCash)
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Sub OnEftposPromptUpdated(astrPromptLines() As String)
        Try
            RaiseEvent EftposPromptUpdated(astrPromptLines)
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Sub OnEftposSuccess(decSale As Decimal, decCash As Decimal)
        Try
            ' Success handlers are isolated one by one, but OnEftposFailed below uses plain
            ' RaiseEvent. There, a throwing failure handler silently stops the ones after it.
            InvokeEachHandler(EftposSuccessEvent, Sub(dlgHandler) DirectCast(dlgHandler, EftposSuccessEventHandler).Invoke(decSale, decCash))
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Sub OnEftposFailed(decSale As Decimal, decCash As Decimal, strErrorText As String)
        Try
            RaiseEvent EftposFailed(decSale, decCash, strErrorText)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Handlers for this event run synchronously, so the caller continues only after every handler
    ''' returns or one throws.
    ''' </summary>
    Public Shared Sub OnEftposEnd()
        Try
            RaiseEvent EftposEnd()
        Catch ex As Exception

        End Try
    End Sub

    Public Shared Sub OnSaleScaleStart(strProduct As String, blnWeightValid As Boolean, decWeight As Decimal, decTare As Decimal, decPriceUnit As Decimal, decPriceTotal As Decimal)
        Try
            RaiseEvent SaleScaleStart(strProduct, blnWeightValid, decWeight, decTare, decPriceUnit, decPriceTotal)
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Sub OnSaleScaleUpdate(strProduct As String, blnWeightValid As Boolean, decWeight As Decimal, decTare As Decimal, decPriceUnit As Decimal, decPriceTotal As Decimal)
        Try
            RaiseEvent SaleScaleUpdate(strProduct, blnWeightValid, decWeight, decTare, decPriceUnit, decPriceTotal)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The nullable value goes to handlers unchanged. No check for Nothing is made here.
    ''' </summary>
    Public Shared Sub OnSaleScaleEnd(lngSaleID As Long?)
        Try
            RaiseEvent SaleScaleEnd(lngSaleID)
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Sub OnSafeDrop(lngShiftID As Long, decAmount As Decimal)
        Try
            ' Each SafeDrop handler gets the same shift ID and amount. A failing handler is
            ' reported through ApplicationError while the rest still run.
            InvokeEachHandler(SafeDropEvent, Sub(dlgHandler) DirectCast(dlgHandler, SafeDropEventHandler).Invoke(lngShiftID, decAmount))
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Sub OnInputParseError()
        Try
            RaiseEvent InputParseError()
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Sub OnInvalidInput()
        Try
            RaiseEvent InvalidInput()
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Sub OnAppConfigChanged()
        Try
            RaiseEvent AppConfigChanged()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' This method forwards e without inspecting it. A null e reaches every handler as Nothing, and
    ''' anything a handler throws on it is swallowed along with the remaining handlers' turn.
    ''' </summary>
    Public Shared Sub OnScaleGotWeight(e As ScaleEventArgs)
        Try
            RaiseEvent ScaleGotWeight(e)
        Catch ex As Exception
        End Try
    End Sub
#End Region

End Class
