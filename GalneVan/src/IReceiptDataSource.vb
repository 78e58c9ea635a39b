''' <summary>
''' Contract for types whose Serialize call returns their data as an XDocument.
''' </summary>
Public Interface IReceiptDataSource
    Function Serialize() As XDocument
End Interface
