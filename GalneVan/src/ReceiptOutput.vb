''' <summary>
''' Nests an abstract entry base class and two derived entry classes, text and bitmap.
''' </summary>
Public Class ReceiptOutput
    Public MustInherit Class ReceiptOutputEntry

    End Class

    Public Class ReceiptOutputEntryText
        Inherits ReceiptOutputEntry

    End Class

    Public Class ReceiptOutputEntryBitmap
        Inherits ReceiptOutputEntry

    End Class
End Class
