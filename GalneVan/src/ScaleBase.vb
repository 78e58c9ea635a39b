''' <summary>
''' Generic abstract class for what a scale looks like in POS.
''' This allows the different scale implementations to be easily
''' interchanged without affecting the rest of the code.
''' </summary>
''' <remarks></remarks>
Public MustInherit Class ScaleBase

    ''' <summary>
    ''' Raised with each reading: status, tare and net weight in KG, and the total price.
    ''' </summary>
    ''' <remarks></remarks>
    Public Event WeightObtained(e As ScaleEventArgs)

    ''' <summary>
    ''' True when PerformZero sends a zero command to the scale.
    ''' </summary>
    Public Overridable ReadOnly Property SupportsZeroCommand As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Gives the scale the tare and unit price of the item being weighed. By default they are kept
    ''' for scales that work out the price here.
    ''' </summary>
    Public Overridable Sub SetParams(decTareKg As Decimal, decPricePerUnitIncTax As Decimal)
        SyncLock Me
            TareKg = decTareKg
            PricePerUnitIncTax = decPricePerUnitIncTax
        End SyncLock
    End Sub

    Public Overridable Sub PerformZero()

    End Sub

    ''' <summary>
    ''' Called by the hardware watchdog: reconnects a scale that has dropped out.
    ''' </summary>
    Public Overridable Sub OnWatchdog()

    End Sub

    Protected Property TareKg As Decimal
    Protected Property PricePerUnitIncTax As Decimal

    ''' <summary>
    ''' This method is called by derived classes when a new weight is obtained.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub OnWeightObtained(sseStatus As ScaleStatusEnum, decTareKg As Decimal, decNetWeightKg As Decimal, decPriceTotalIncTax As Decimal)
        ' Handlers run on the raising thread. The OPOS, ICL and serial scales call this from
        ' background threads, so UI handlers must marshal to the form thread.
        RaiseEvent WeightObtained(New ScaleEventArgs(sseStatus, decTareKg, decNetWeightKg, decPriceTotalIncTax))
    End Sub

End Class
