' Describes a recorded purchase and the item lines within it, shaped for Newtonsoft.Json through
' JsonProperty keys. SaleItem can be built empty and filled by the serializer, or built in code
' through the full constructor. Purchase carries optional money fields and a list of SaleItem.
' Each class overrides ToString with a short human-readable label.
Imports Newtonsoft.Json

Namespace Models
    Public Class SaleItem

        <JsonProperty("name")>
        Public Property Name As String

        <JsonProperty("total_amount")>
        Public Property TotalAmount As Decimal

        ''' <summary>
        ''' Quantity and UnitAmount are optional, but TotalAmount is not, so an absent
        ''' "total_amount" deserializes as 0.
        ''' </summary>
        <JsonProperty("quantity")>
        Public Property Quantity As Integer?

        <JsonProperty("unit_amount")>
        Public Property UnitAmount As Decimal?

        <JsonProperty("sku")>
        Public Property SKU As String

        <JsonProperty("category")>
        Public Property Category As String

        ''' <summary>
        ''' With both constructors public, Newtonsoft.Json uses this parameterless one, then sets
        ''' each property.
        ''' </summary>
        Public Sub New()

        End Sub

        Public Sub New(strName As String, decTotalAmount As Decimal, intQuantity As Integer?, decUnitAmount As Decimal?, strSKU As String, strCategory As String)
            Me.Name = strName
            Me.TotalAmount = decTotalAmount
            Me.Quantity = intQuantity
            Me.UnitAmount = decUnitAmount
            Me.SKU = strSKU
            Me.Category = strCategory
        End Sub

        Public Overrides Function ToString() As String
            ' Trace: Quantity 2, Name "Latte", UnitAmount 4.5 gives "2 x Latte @ $4.50" under
            ' en-US, because "C2" formats with the current culture's currency. A Nothing Name
            ' joins as an empty string under the & operator.
            If Me.Quantity IsNot Nothing Then
                If Me.UnitAmount IsNot Nothing Then
                    Return CStr(Me.Quantity.Value) & " x " & Me.Name & " @ " & Me.UnitAmount.Value.ToString("C2")
                Else
                    Return CStr(Me.Quantity.Value) & " x " & Me.Name
                End If
            Else
                If Me.UnitAmount IsNot Nothing Then
                    Return Me.Name & " @ " & Me.UnitAmount.Value.ToString("C2")
                Else
                    Return Me.Name
                End If
            End If
        End Function

    End Class

    Public Class Purchase

        <JsonProperty("id")>
        Public Property ID As Integer

        <JsonProperty("pax")>
        Public Property Pax As Integer?

        <JsonProperty("point_transaction_id")>
        Public Property PointTransactionID As Integer?

        <JsonProperty("tax")>
        Public Property Tax As Decimal?

        <JsonProperty("service_charge")>
        Public Property ServiceCharge As Decimal?

        <JsonProperty("discount")>
        Public Property Discount As Decimal?

        <JsonProperty("original_amount")>
        Public Property OriginalAmount As Decimal?

        <JsonProperty("currency")>
        Public Property Currency As String

        <JsonProperty("created_at")>
        Public Property CreatedAt As Date?

        ''' <summary>
        ''' Unlike Reward.Photos, this list has a setter and no initializer, so it stays Nothing
        ''' when "purchase_items" is absent.
        ''' </summary>
        <JsonProperty("purchase_items")>
        Public Property PurchaseItems As List(Of SaleItem)

        Public Overrides Function ToString() As String
            ' CStr follows the current culture, so 12.5 may print as "7: 12,5" in some locales.
            Return CStr(ID) & ": " & (If(OriginalAmount IsNot Nothing, CStr(OriginalAmount.Value), "null"))
        End Function

    End Class

End Namespace
