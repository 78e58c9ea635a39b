''' <summary>
''' The legacy ESC/P (ESC/POS) commands: ESC @ to reset, ESC E / ESC - for bold and underline,
''' ESC ! for double width, FS p for stored logos, GS k for CODE128 barcodes, GS V for the cut,
''' ESC p for the drawer kick and GS v 0 for raster images.
''' </summary>
Public Class PrinterControlSequencesEscP
    Inherits PrinterControlSequences

    Public Overrides ReadOnly Property Init As Byte()
        Get
            Return {&H1B, &H40}
        End Get
    End Property

    Public Overrides ReadOnly Property Bold As Byte()
        Get
            Return {&H1B, &H45, 1}
        End Get
    End Property

    Public Overrides ReadOnly Property Underline As Byte()
        Get
            Return {&H1B, &H2D, 1}
        End Get
    End Property

    Public Overrides ReadOnly Property Wide As Byte()
        Get
            Return {&H1B, &H21, &H20}
        End Get
    End Property

    Public Overrides ReadOnly Property Normal As Byte()
        Get
            Return {&H1B, &H21, 0, &H1B, &H45, 0, &H1B, &H2D, 0}
        End Get
    End Property

    Public Overrides ReadOnly Property Logo As Byte()
        Get
            Return Logo(1)
        End Get
    End Property

    Public Overrides ReadOnly Property Logo(bytIndex As Byte) As Byte()
        Get
            Return {&H1C, &H70, bytIndex, 0}
        End Get
    End Property

    Public Overrides ReadOnly Property Barcode(strBarcode As String, bytHeightDots As Byte, intPrinterWidthPixels As Integer) As Byte()
        Get
            Dim abytData As Byte() = System.Text.Encoding.ASCII.GetBytes("{B" & strBarcode)
            ' Centred, module width 2, text below, then GS k 73 (CODE128) with the data length.
            Return ConcatArrays({&H1B, &H61, 1, &H1D, &H77, 2, &H1D, &H48, 2, &H1D, &H68, bytHeightDots, &H1D, &H6B, 73, CByte(abytData.Length)},
                                abytData,
                                {&H1B, &H61, 0})
        End Get
    End Property

    Public Overrides ReadOnly Property Cut(bytCutFeedDots As Byte) As Byte()
        Get
            Return {&H1D, &H56, &H42, bytCutFeedDots}
        End Get
    End Property

    Public Overrides ReadOnly Property KickDrawer(bytPinIndex As Byte, bytOnTime As Byte, bytOffTime As Byte) As Byte()
        Get
            Return {&H1B, &H70, bytPinIndex, bytOnTime, bytOffTime}
        End Get
    End Property

    Public Overrides ReadOnly Property Bitmap(bBitmap As Drawing.Bitmap, intPrinterWidthPixels As Integer) As Byte()
        Get
            Dim imBitmap As ImageManipulator = ImageManipulator.FromBitmap(bBitmap)
            imBitmap.DitherPixels()
            Dim intWidthBytes As Integer = (imBitmap.Width + 7) \ 8
            Return ConcatArrays({&H1D, &H76, &H30, 0,
                                 CByte(intWidthBytes And &HFF), CByte(intWidthBytes >> 8),
                                 CByte(imBitmap.Height And &HFF), CByte(imBitmap.Height >> 8)},
                                imBitmap.ToPrinterBytes(True))
        End Get
    End Property
End Class

''' <summary>
''' Senor printers take the ESC/P command set; their cut is the partial cut ESC m after a feed.
''' </summary>
Public Class PrinterControlSequencesSenor
    Inherits PrinterControlSequencesEscP

    Public Overrides ReadOnly Property Cut(bytCutFeedDots As Byte) As Byte()
        Get
            Return {&H1B, &H4A, bytCutFeedDots, &H1B, &H6D}
        End Get
    End Property
End Class

''' <summary>
''' The RM-5800's internal printer in its ESC/P mode: bitmaps go as raster lines with a height
''' prefix (ESC V), and the cut is a feed (ESC J) followed by ESC i, as RM5800Printer sends them.
''' </summary>
Public Class PrinterControlSequencesRM5800
    Inherits PrinterControlSequencesEscP

    Public Overrides ReadOnly Property Cut(bytCutFeedDots As Byte) As Byte()
        Get
            Return {&H1B, AscW("J"c), bytCutFeedDots, &H1B, AscW("i"c)}
        End Get
    End Property

    Public Overrides ReadOnly Property Bitmap(bBitmap As Drawing.Bitmap, intPrinterWidthPixels As Integer) As Byte()
        Get
            Dim imBitmap As ImageManipulator = ImageManipulator.FromBitmap(bBitmap)
            imBitmap.DitherPixels()
            Return ConcatArrays({&H1B, AscW("="c), 1, &H1B, AscW("V"c)},
                                BitConverter.GetBytes(CUShort(imBitmap.Height)),
                                imBitmap.ToPrinterBytes(False))
        End Get
    End Property
End Class
