''' <summary>
''' Pairs a kit item with a sale line entry and the quantity used from that line.
''' </summary>
Friend Class PosKitItemUsageEntry

    Public ReadOnly Property PosKitItem As PosKitItem

    Public ReadOnly Property LineItem As PosKitLineEntry
    Public ReadOnly Property Quantity As Decimal

    Public Sub New(pkiPosKitItem As PosKitItem, pkleLineItem As PosKitLineEntry, decQuantity As Decimal)
        PosKitItem = pkiPosKitItem
        LineItem = pkleLineItem
        Me.Quantity = decQuantity
    End Sub

    ''' <summary>
    ''' Uses reference identity (Is) on both the kit item and the line, so two entries group only
    ''' when they hold the very same objects, not merely equal values.
    ''' </summary>
    Public Shared Function CanGroup(left As PosKitItemUsageEntry, right As PosKitItemUsageEntry) As Boolean
        Return left.PosKitItem Is right.PosKitItem AndAlso left.LineItem Is right.LineItem
    End Function

    Public Overrides Function ToString() As String
        Return Me.Quantity & " x " & Me.LineItem.Product.Description
    End Function

End Class
