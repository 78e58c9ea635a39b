''' <summary>
''' CustomerCopy is 0, the value an unassigned ReceiptType holds.
''' </summary>
Public Enum ReceiptType
    CustomerCopy
    MerchantCopy
    Settlement
    Logon
    Audit
End Enum
