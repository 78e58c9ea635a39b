''' <summary>
''' CustomerCopy is 0, the value an unassigned ReceiptType holds.
''' </summary>
Public Enum ReceiptType
    CustomerCopy
    MerchantCopy
    Settlement
    Logon
    Audit
    ' Names the till uses for the same copies.
    Customer = CustomerCopy
    Merchant = MerchantCopy
    Sale = CustomerCopy
End Enum
