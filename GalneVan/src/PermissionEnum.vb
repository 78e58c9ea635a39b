''' <summary>
''' Permission identifiers with Integer values 0 to 17 in declaration order. Inserting or reordering
''' members changes the value of every member after the change.
''' </summary>
Public Enum PermissionEnum As Integer
    AllowManagerDiscounts
    AllowRefunds
    AllowMarkdowns
    AllowCashDrawer
    AllowNegativeSales
    AllowSafeDrop
    AllowProductEdit
    AllowLabelPrint
    AllowCashAdjustment
    AllowReprintReceipt
    AllowChangePrice
    AllowCustomTare
    AllowStockAdjust
    AllowStocktake
    AllowWastage
    AllowSaleStatistics
    AllowAdjustStartShift
    AllowRefundSale
End Enum
