''' <summary>
''' Event data holding a status plus tare, net weight in kilograms and total price including tax,
''' all set once in the constructor and read-only afterwards.
''' </summary>
Public Class ScaleEventArgs
    Inherits EventArgs

    Public ReadOnly Property Status As ScaleStatusEnum
    Public ReadOnly Property TareKg As Decimal
    Public ReadOnly Property NetWeightKg As Decimal
    Public ReadOnly Property PriceTotalIncTax As Decimal

    Public Sub New(ByVal sseStatus As ScaleStatusEnum, ByVal decTareKg As Decimal, ByVal decNetWeightKg As Decimal, ByVal decPriceTotalIncTax As Decimal)
        Status = sseStatus
        TareKg = decTareKg
        NetWeightKg = decNetWeightKg
        PriceTotalIncTax = decPriceTotalIncTax
    End Sub

End Class
