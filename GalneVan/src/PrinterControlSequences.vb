Imports System.Drawing
Imports System.Drawing.Imaging

''' <summary>
''' The byte sequences of one printer language. Each language gives the style, logo, barcode, cut,
''' drawer and raster-image commands; PrinterStream writes them between the receipt's text.
''' </summary>
Public MustInherit Class PrinterControlSequences
    Public MustOverride ReadOnly Property Init As Byte()
    Public MustOverride ReadOnly Property Bold As Byte()
    Public MustOverride ReadOnly Property Underline As Byte()
    Public MustOverride ReadOnly Property Wide As Byte()
    Public MustOverride ReadOnly Property Normal As Byte()
    Public MustOverride ReadOnly Property Logo As Byte()
    Public MustOverride ReadOnly Property Logo(bytIndex As Byte) As Byte()
    Public MustOverride ReadOnly Property Barcode(strBarcode As String, bytHeightDots As Byte, intPrinterWidthPixels As Integer) As Byte()
    Public MustOverride ReadOnly Property Cut(bytCutFeedDots As Byte) As Byte()
    Public MustOverride ReadOnly Property KickDrawer(bytPinIndex As Byte, bytOnTime As Byte, bytOffTime As Byte) As Byte()
    Public MustOverride ReadOnly Property Bitmap(bBitmap As Bitmap, intPrinterWidthPixels As Integer) As Byte()

    ''' <summary>A cut with no feed.</summary>
    Public ReadOnly Property Cut As Byte()
        Get
            Return Cut(0)
        End Get
    End Property

    ''' <summary>A bitmap at its own width.</summary>
    Public ReadOnly Property Bitmap(bBitmap As Bitmap) As Byte()
        Get
            Return Bitmap(bBitmap, bBitmap.Width)
        End Get
    End Property

    ''' <summary>A logo stored in the printer's non-volatile memory.</summary>
    Public ReadOnly Property NVLogo(bytIndex As Byte) As Byte()
        Get
            Return Logo(bytIndex)
        End Get
    End Property

    ''' <summary>Sent once when the program opens the printer: the language's Init.</summary>
    Public Overridable Sub AppStartInit(sStream As IO.Stream)
        sStream.Write(Init, 0, Init.Length)
    End Sub

    ''' <summary>A copy of the bitmap in 1 bit a pixel, dark pixels black, as OPOS prints them.</summary>
    Public Shared Function GetBitmapBlackWhite(bSource As Bitmap) As Bitmap
        Dim bResult As New Bitmap(bSource.Width, bSource.Height, PixelFormat.Format1bppIndexed)
        Dim bdData As BitmapData = bResult.LockBits(New Rectangle(0, 0, bResult.Width, bResult.Height), ImageLockMode.WriteOnly, PixelFormat.Format1bppIndexed)
        Dim abytRow(bdData.Stride - 1) As Byte

        For intY As Integer = 0 To bSource.Height - 1
            Array.Clear(abytRow, 0, abytRow.Length)
            For intX As Integer = 0 To bSource.Width - 1
                ' Palette entry 1 is white: a light pixel sets its bit.
                If bSource.GetPixel(intX, intY).GetBrightness() >= 0.5 Then abytRow(intX \ 8) = abytRow(intX \ 8) Or CByte(&H80 >> (intX Mod 8))
            Next
            Runtime.InteropServices.Marshal.Copy(abytRow, 0, bdData.Scan0 + intY * bdData.Stride, abytRow.Length)
        Next
        bResult.UnlockBits(bdData)
        Return bResult
    End Function
End Class
