''' <summary>
''' Button actions with None as 0 and the other 23 numbered 1 to 23 in declaration order. Inserting
''' a member shifts every value after it.
''' </summary>
Public Enum PosButtonAction
    None
    CancelEntry
    DeleteRow
    ChangeQuantity
    SaleDiscount
    SaleNotes
    LineNotes
    PrintLabel
    ProductMenu
    CancelSale
    RefundLine
    ProductSearch
    Loyalty
    ProductOptions
    ReprintReceipt
    SuspendResume
    ChangePrice
    HotCashier
    Tender
    SafeDrop
    CashDrawer
    ProcessInvoice
    AddAmount
    UnloadAndPrintBarcode
End Enum
