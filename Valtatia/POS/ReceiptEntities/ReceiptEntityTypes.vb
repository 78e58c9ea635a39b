Imports System.Windows.Forms

Namespace POS.ReceiptEntities
    Public Class ReceiptEntityText
        Inherits ReceiptEntity

        Public ReadOnly Property Text As String

        Public Sub New(strText As String)
            Text = strText
        End Sub
    End Class

    ''' <summary>Turns bold on for the text that follows.</summary>
    Public Class ReceiptEntityBold
        Inherits ReceiptEntity
    End Class

    ''' <summary>Turns underline on for the text that follows.</summary>
    Public Class ReceiptEntityUnderline
        Inherits ReceiptEntity
    End Class

    ''' <summary>Turns double width on for the text that follows.</summary>
    Public Class ReceiptEntityWide
        Inherits ReceiptEntity
    End Class

    ''' <summary>Turns bold, underline and double width off.</summary>
    Public Class ReceiptEntityNormal
        Inherits ReceiptEntity
    End Class

    Public Class ReceiptEntityBarcode
        Inherits ReceiptEntity

        Public ReadOnly Property Text As String

        Public Sub New(strText As String)
            Text = strText
        End Sub
    End Class

    ''' <summary>A logo stored in the printer's non-volatile memory, by its key.</summary>
    Public Class ReceiptEntityNVLogo
        Inherits ReceiptEntity

        Public ReadOnly Property Index As Byte

        Public Sub New(bytIndex As Byte)
            Index = bytIndex
        End Sub
    End Class

    ''' <summary>An image placed across the paper width. The bitmap may be Nothing (a missing file).</summary>
    Public Class ReceiptEntityBitmap
        Inherits ReceiptEntity

        Public Shadows ReadOnly Property Bitmap As System.Drawing.Bitmap
        Public ReadOnly Property Alignment As HorizontalAlignment
        ''' <summary>The file the image was loaded from, if any.</summary>
        Public ReadOnly Property FileName As String
        Public ReadOnly Property Height As Integer
        Public ReadOnly Property Width As Integer

        Public Sub New(bBitmap As System.Drawing.Bitmap, haAlignment As HorizontalAlignment)
            Me.New(Nothing, bBitmap, If(bBitmap?.Height, 0), If(bBitmap?.Width, 0), haAlignment)
        End Sub

        Public Sub New(strFileName As String, bBitmap As System.Drawing.Bitmap, intHeight As Integer, intWidth As Integer, haAlignment As HorizontalAlignment)
            FileName = strFileName
            Bitmap = bBitmap
            Height = intHeight
            Width = intWidth
            Alignment = haAlignment
        End Sub
    End Class
End Namespace
