''' <summary>
''' Wraps one sale line row and its product, copying barcode, unit price and quantity from the row
''' at construction. Only Quantity can change afterwards, and later edits to the row do not show in
''' the copied values.
''' </summary>
Friend Class PosKitLineEntry

    Public ReadOnly Property SaleLineRow As dsSaleEntry.dtSaleLinesRow

    Public ReadOnly Property Product As Product

    Public ReadOnly Property ProductCode As String

    Public ReadOnly Property Barcode As String

    Public ReadOnly Property UnitPrice As Decimal

    Public Property Quantity As Decimal

    Public Sub New(drRow As dsSaleEntry.dtSaleLinesRow, pProduct As Product)
        SaleLineRow = drRow
        Product = pProduct
        ProductCode = pProduct.ProductCode
        Barcode = drRow.Barcode
        UnitPrice = drRow.PricePerItem
        Quantity = drRow.Quantity
    End Sub

    ''' <summary>
    ''' Hashes by the row's Index. Equals is not overridden, so equality stays by reference.
    ''' </summary>
    Public Overrides Function GetHashCode() As Integer
        Return SaleLineRow.Index
    End Function

    Public Overrides Function ToString() As String
        Return Me.Quantity.ToString & " x " & Me.Product.Description
    End Function

End Class
