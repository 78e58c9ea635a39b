Namespace POS.ReceiptEntities
    ''' <summary>
    ''' One piece of a receipt. The subclasses beside this file are what a receipt layout is broken
    ''' into (text and style tags, barcodes, bitmaps, stored logos); the nested classes are the
    ''' printer-level commands that a receipt preview lays out.
    ''' </summary>
    Public MustInherit Class ReceiptEntity

        ''' <summary>Printer reset: drops what is pending and restores the default style.</summary>
        Public Class Reset
            Inherits ReceiptEntity
        End Class

        Public Class CRLF
            Inherits ReceiptEntity
        End Class

        Public Class Cut
            Inherits ReceiptEntity
        End Class

        ''' <summary>Prints a logo stored in the printer.</summary>
        Public Class PrintLogo
            Inherits ReceiptEntity
        End Class

        ''' <summary>Changes the text style; a style left Nothing stays as it is.</summary>
        Public Class SetTextMode
            Inherits ReceiptEntity

            Public Property Bold As Boolean?
            Public Property Underline As Boolean?
            Public Property DoubleWide As Boolean?
            Public Property DoubleHigh As Boolean?
        End Class

        Public Class CharOutput
            Inherits ReceiptEntity

            Public Property Text As String
        End Class

        Public Class Barcode
            Inherits ReceiptEntity

            Public Property Text As String
        End Class

        ''' <summary>Height in dots of the barcodes that follow.</summary>
        Public Class BarcodeHeight
            Inherits ReceiptEntity

            Public Property Height As Integer
        End Class

        ''' <summary>A raster image: Height rows of WidthBytes bytes, the leftmost dot in the high bit, a set bit black.</summary>
        Public Class Bitmap
            Inherits ReceiptEntity

            Public Property Bytes As Byte()
            Public Property WidthBytes As Integer
            Public Property Height As Integer
        End Class
    End Class
End Namespace
