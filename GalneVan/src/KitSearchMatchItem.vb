''' <summary>
''' Records which sale barcode was chosen for one kit item, along with the kit item's id and
''' required quantity, both taken from the kit item record at construction. IsEqual treats two items
''' as equal only when id, quantity and barcode all match.
''' </summary>
Public Class KitSearchMatchItem

    Public ReadOnly Property PosKitItemID As Guid

    Public ReadOnly Property Barcode As String

    Public ReadOnly Property Quantity As Integer

    Public ReadOnly Property KitItem As DbPcsPosKitItem

    Public Sub New(pkiKitItem As DbPcsPosKitItem, strBarcode As String)
        '
        PosKitItemID = pkiKitItem.PosKitItemID
        Barcode = strBarcode
        Quantity = pkiKitItem.PosKitItemQty
        KitItem = pkiKitItem
        '
    End Sub

    Public Function IsEqual(ksmiItem As KitSearchMatchItem) As Boolean
        '
        If ksmiItem.PosKitItemID <> PosKitItemID Then Return False
        If ksmiItem.Quantity <> Quantity Then Return False
        If ksmiItem.Barcode <> Barcode Then Return False
        '
        Return True
        '
    End Function

End Class
