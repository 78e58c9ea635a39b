''' <summary>
''' Source: https://sourceforge.net/p/escpos-net/wiki/Usage/
''' </summary>
Public Class PrinterControlSequencesEscPNew
    Inherits PrinterControlSequences

    Public Overrides ReadOnly Property Init As Byte()
        Get
            ' Each getter here builds a fresh array from its literal, so callers may change the
            ' returned bytes without affecting later calls.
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
            ' Three 3-byte commands that repeat the opcodes of Bold, Underline and Wide with a
            ' zero parameter, so one send clears all three styles.
            Return {&H1B, &H45, 0, &H1B, &H2D, 0, &H1B, &H21, 0}
        End Get
    End Property

    Public Overrides ReadOnly Property Logo As Byte()
        Get
            ' Same bytes as Logo(1); the overload below takes the index instead.
            Return {&H1C, &H70, &H1, CByte(0)}
        End Get
    End Property

    Public Overrides ReadOnly Property Logo(bytIndex As Byte) As Byte()
        Get
            Return {&H1C, &H70, bytIndex, CByte(0)}
        End Get
    End Property

    Public Overrides ReadOnly Property Barcode(strBarcode As String, bytHeightDots As Byte, intPrinterWidthPixels As Integer) As Byte()
        Get
            Dim thearray = System.Text.Encoding.ASCII.GetBytes(strBarcode)
            Dim thefinalarray(thearray.Length + 9 - 1) As Byte
            ' The count byte thearray.Length + 2 covers the two prefix characters "{B" plus the
            ' ASCII data, so "12345" gives 7; the leading &H1B &H61 1 is undone by the trailing
            ' &H1B &H61 0.
            Return ConcatArrays(
                                {&H1B, &H61, 1, &H1D, &H77, 4, &H1D, &H66, 0, &H1D, &H48, 2, &H1D, &H68, bytHeightDots, &H1D, &H6B, 73, thearray.Length + 2},
                                {Asc("{"), Asc("B")},
                                thearray,
                                {&H1B, &H61, 0}
                       )
        End Get
    End Property

    Public Overrides ReadOnly Property Cut(bytCutFeedDots As Byte) As Byte()
        Get
            ' bytCutFeedDots is passed through unchanged as the final byte.
            Return {&H1D, &H56, &H41, bytCutFeedDots}
        End Get
    End Property

    Public Overrides ReadOnly Property KickDrawer(bytPinIndex As Byte, bytOnTime As Byte, bytOffTime As Byte) As Byte()
        Get
            Return {&H1B, &H70, bytPinIndex, bytOnTime, bytOffTime}
        End Get
    End Property

    Public Overrides ReadOnly Property Bitmap(bBitmap As Drawing.Bitmap, intPrinterWidthPixels As Integer) As Byte()
        Get
            Dim manipulator = ImageManipulator.FromBitmap(bBitmap)
            ' Dithering runs before conversion, so ToPrinterBytes works on the dithered pixels.
            manipulator.DitherPixels()
            Dim tempbytes As Byte() = manipulator.ToPrinterBytes(True)
            ' GetBytes on an Integer gives four bytes in machine byte order; the +10 counts the
            ' six header bytes, two width bytes and two height bytes before the data, so 1000 data
            ' bytes give 1010.
            Dim length As Byte() = BitConverter.GetBytes(tempbytes.Length + 10)
            ' CUShort keeps width and height to two bytes each and throws OverflowException above
            ' 65535.
            Dim imgWdth As Byte() = BitConverter.GetBytes(CUShort(manipulator.Width))
            Dim imgHgt As Byte() = BitConverter.GetBytes(CUShort(manipulator.Height))
            Return ConcatArrays(
                        {&H1D, &H38, &H4C},
                        length,
                        {&H30, &H70, &H30, &H1, &H1, &H31},
                        imgWdth,
                        imgHgt,
                        tempbytes,
                        {&H1D, &H28, &H4C, &H2, &H0, &H30, &H32}
                    )
        End Get
    End Property

End Class
