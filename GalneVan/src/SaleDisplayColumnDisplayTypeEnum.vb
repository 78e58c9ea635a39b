''' <summary>
''' Display types for sale display columns, numbered 0 to 5 in declaration order.
''' </summary>
Public Enum SaleDisplayColumnDisplayTypeEnum
    General
    Weight
    Quantity
    Description
    PricePerItem
    Linetotal
End Enum
