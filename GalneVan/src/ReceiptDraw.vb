' Turns a list of receipt commands into drawable output lines: text lines of styled characters and
' bitmap lines of one byte per dot. Generate walks the commands once and carries state from one
' command to the next: the current text style, the pending characters, the dot offset used for
' wrapping and the barcode height. Any command that draws graphics first flushes pending text,
' then appends a BitmapLine built by GenerateBitmap or GenerateBarcode. Logo and cut commands
' become marker text lines. ToBitmap later turns a BitmapLine into a black-and-white Bitmap.
Imports System.Runtime.InteropServices
Imports Valtatia.Barcoding.Rendering

Public MustInherit Class ReceiptDraw
    ''' <summary>
    ''' intWidthDots is the print width in dots and intCharWidth the dots each character takes;
    ''' together they drive text wrapping and fix the row length of every bitmap produced.
    ''' </summary>
    Public Shared Function Generate(lstEntities As List(Of ReceiptEntity), intWidthDots As Integer, intCharWidth As Integer) As List(Of ReceiptDraw)
        Dim lstCharacters As New List(Of Character)
        Dim intCharOffset As Integer
        Dim blnWide As Boolean
        Dim blnHigh As Boolean
        Dim blnBold As Boolean
        Dim blnUnderline As Boolean
        Dim intBarcodeHeight As Integer

        Dim lstLines As New List(Of ReceiptDraw)

        lstLines.Clear()
        intCharOffset = 0
        blnWide = False
        blnHigh = False
        blnBold = False
        blnUnderline = False
        intBarcodeHeight = 0


        'Produce output "lines" from command list
        For Each RE In lstEntities
            Select Case RE.GetType
                Case GetType(ReceiptEntity.Reset)
                    ' A reset discards every line produced so far, not only the style, so just the
                    ' commands after the last reset reach the result.
                    lstLines.Clear()
                    lstCharacters = New List(Of Character)
                    intCharOffset = 0
                    blnWide = False
                    blnHigh = False
                    blnBold = False
                    blnUnderline = False
                    intBarcodeHeight = 0
                Case GetType(ReceiptEntity.CRLF)
                    ' A line break is pushed even when no characters are pending, which yields an
                    ' empty TextLine and keeps blank lines in the output.
                    lstLines.Add(New TextLine With {.Characters = lstCharacters})
                    lstCharacters = New List(Of Character)
                    intCharOffset = 0

                Case GetType(ReceiptEntity.SetTextMode)

                    Dim REC As ReceiptEntity.SetTextMode = RE

                    ' Each style field is nullable; a missing value keeps the current setting, so
                    ' one command can change a single attribute.
                    If REC.Bold IsNot Nothing Then blnBold = REC.Bold
                    If REC.DoubleHigh IsNot Nothing Then blnHigh = REC.DoubleHigh
                    If REC.DoubleWide IsNot Nothing Then blnWide = REC.DoubleWide
                    If REC.Underline IsNot Nothing Then blnUnderline = REC.Underline

                Case GetType(ReceiptEntity.PrintLogo)
                    Dim REC As ReceiptEntity.PrintLogo = RE

                    ' Pending text is flushed first so the marker lands on its own line after the
                    ' text that came before it.
                    If lstCharacters.Count > 0 Then
                        lstLines.Add(New TextLine With {.Characters = lstCharacters})
                        lstCharacters = New List(Of Character)
                        intCharOffset = 0
                    End If

                    ' The logo is represented only by a marker text line, not by image data.
                    lstLines.Add(StringToTextLine("[LOGO_IMG]"))

                Case GetType(ReceiptEntity.Cut)

                    If lstCharacters.Count > 0 Then
                        lstLines.Add(New TextLine With {.Characters = lstCharacters})
                        lstCharacters = New List(Of Character)
                        intCharOffset = 0
                    End If

                    ' A cut is likewise shown as an unstyled marker text line.
                    lstLines.Add(StringToTextLine("[CUT]"))

                Case GetType(ReceiptEntity.Bitmap)
                    Dim REC As ReceiptEntity.Bitmap = RE

                    If lstCharacters.Count > 0 Then
                        lstLines.Add(New TextLine With {.Characters = lstCharacters})
                        lstCharacters = New List(Of Character)
                        intCharOffset = 0
                    End If

                    lstLines.Add(GenerateBitmap(REC, intWidthDots))

                Case GetType(ReceiptEntity.CharOutput)
                    Dim REC As ReceiptEntity.CharOutput = RE

                    For Each chrChar In REC.Text
                        ' Wrapping is checked per character. With intWidthDots 384 and
                        ' intCharWidth 12, the 32nd character ends at 384, which still fits; the
                        ' 33rd would reach 396, so the pending line is pushed and that character
                        ' starts a new line at offset 12.
                        Dim intChunkOffset As Integer = intCharOffset + intCharWidth
                        If intChunkOffset > intWidthDots Then
                            lstLines.Add(New TextLine With {.Characters = lstCharacters})
                            lstCharacters = New List(Of Character)
                            intChunkOffset = intCharWidth
                        End If

                        intCharOffset = intChunkOffset

                        ' The style active at this moment is copied into the character, so later
                        ' mode changes leave queued text as it is.
                        lstCharacters.Add(New Character(chrChar, blnWide, blnHigh, blnBold, blnUnderline))
                    Next
                Case GetType(ReceiptEntity.BarcodeHeight)
                    Dim REC As ReceiptEntity.BarcodeHeight = RE

                    ' The height stays in force for all later barcodes until another height
                    ' command or a reset; at the default 0 a barcode yields a BitmapLine with no
                    ' rows.
                    intBarcodeHeight = REC.Height
                Case GetType(ReceiptEntity.Barcode)
                    Dim REC As ReceiptEntity.Barcode = RE

                    If lstCharacters.Count > 0 Then
                        lstLines.Add(New TextLine With {.Characters = lstCharacters})
                        lstCharacters = New List(Of Character)
                        intCharOffset = 0
                    End If

                    lstLines.Add(GenerateBarcode(REC, intWidthDots, intBarcodeHeight))

            End Select
        Next

        'End of list - push last line here
        If lstCharacters.Count > 0 Then
            lstLines.Add(New TextLine With {.Characters = lstCharacters})
        End If

        Return lstLines
    End Function

    Private Shared Function StringToTextLine(strText As String) As TextLine
        Dim tlLine As New TextLine

        ' Marker characters carry no styling.
        tlLine.Characters = New List(Of Character)

        For Each strChar As Char In strText
            tlLine.Characters.Add(New ReceiptDraw.Character(strChar, False, False, False, False))
        Next

        Return tlLine
    End Function

    Private Shared Function GenerateBarcode(bBarcode As ReceiptEntity.Barcode, intWidthDots As Integer, intBarcodeHeight As Integer) As BitmapLine
        Dim blBitmap As New BitmapLine
        blBitmap.BitmapLines = New List(Of Byte())
        Dim intIndex As Integer
        Dim intBarcodePosition As Integer

        ' The bits come from the library renderer, packed eight per byte; the same pattern is
        ' repeated for every row, so the height only stretches the bars.
        Dim bytBitmap As Byte() = RendererEAN128.GetBarcodeBits(bBarcode.Text)

        For intLine As Integer = 0 To intBarcodeHeight - 1
            ' Each row holds one byte per dot, preset to 0xFF (white), so dots past the end of the
            ' barcode stay blank.
            Dim bytLine(0 To intWidthDots - 1) As Byte

            For i = 0 To bytLine.Length - 1
                bytLine(i) = &HFF
            Next

            intIndex = 0
            intBarcodePosition = 0

            For i As Integer = 0 To bytBitmap.Length - 1
                ' Bits are taken least significant first and a set bit becomes 0x00 (black). Bits
                ' whose dot position reaches intWidthDots are dropped, so a barcode wider than the
                ' paper is clipped on the right.
                For b = 0 To 7
                    If i * 8 + b < intWidthDots Then
                        If (bytBitmap(intBarcodePosition) And (1 << b)) Then
                            bytLine(intIndex) = &H0
                        Else
                            bytLine(intIndex) = &HFF
                        End If
                        intIndex += 1
                    End If
                Next
                intBarcodePosition += 1
            Next

            blBitmap.BitmapLines.Add(bytLine)
        Next

        Return blBitmap
    End Function
    Private Shared Function GenerateBitmap(bBitmap As ReceiptEntity.Bitmap, intWidthDots As Integer) As BitmapLine
        Dim blBitmap As New BitmapLine
        blBitmap.BitmapLines = New List(Of Byte())
        Dim intIndex As Integer
        Dim intPos As Integer

        ' One row per bBitmap.Height, each built from WidthBytes bytes of bBitmap.Bytes.
        For intLine As Integer = 0 To bBitmap.Height - 1
            Dim bytLine(0 To intWidthDots - 1) As Byte

            For i = 0 To bytLine.Length - 1
                bytLine(i) = &HFF
            Next

            intIndex = 0

            For i As Integer = 0 To bBitmap.WidthBytes - 1
                ' Bits are read most significant first, the opposite order to GenerateBarcode;
                ' only set bits are written, as black, because the row starts white.
                For b = 7 To 0 Step -1
                    If i * 8 + b < intWidthDots Then
                        If (bBitmap.Bytes(intPos) And (1 << b)) Then
                            bytLine(intIndex) = &H0
                        End If
                        intIndex += 1
                    End If
                Next
                ' intPos is not reset between rows, so Bytes is consumed as one continuous
                ' row-major stream.
                intPos += 1
            Next

            blBitmap.BitmapLines.Add(bytLine)
        Next

        Return blBitmap
    End Function

    Public Class TextLine
        Inherits ReceiptDraw

        Public Property Characters As List(Of Character)

        Public Overrides Function ToString() As String
            ' Style flags are dropped; only the plain characters are joined.
            Return String.Join("", Characters.Select(Function(c) c.Character))
        End Function
    End Class

    Public Class BitmapLine
        Inherits ReceiptDraw

        ''' <summary>
        ''' Each array is one row of dots with one byte per dot, and rows may differ in length.
        ''' </summary>
        Public Property BitmapLines As List(Of Byte())


        Public Function ToBitmap() As Bitmap
            Dim intWidth As Integer

            'Print width is used
            For Each bytLine In BitmapLines
                ' The widest row sets the image width.
                If bytLine.Count > intWidth Then
                    intWidth = bytLine.Count
                End If
            Next

            ' One pixel row per stored row, at three bytes per pixel.
            Dim bmpBitmap = New Bitmap(intWidth, BitmapLines.Count, Imaging.PixelFormat.Format24bppRgb)

            Dim bdBitmapdata = bmpBitmap.LockBits(New Rectangle(0, 0, bmpBitmap.Width, bmpBitmap.Height),
                                                  Imaging.ImageLockMode.WriteOnly,
                                                  Imaging.PixelFormat.Format24bppRgb)

            ' Stride can be larger than three bytes times the width because each locked row is
            ' padded to a multiple of four bytes; the buffer spans a full stride and is reused for
            ' every row.
            Dim bytScanLine(bdBitmapdata.Stride - 1) As Byte

            For y = 0 To BitmapLines.Count - 1
                Dim bytLine = BitmapLines(y)
                Dim intLinePos As Integer = 0

                For x = 0 To bytLine.Length - 1
                    ' Values above 127 count as white, so the 0xFF and 0x00 written by the
                    ' generators map straight to white and black pixels.
                    If bytLine(x) > 127 Then
                        'White
                        bytScanLine(intLinePos + 0) = 255
                        bytScanLine(intLinePos + 1) = 255
                        bytScanLine(intLinePos + 2) = 255
                    Else
                        'Black
                        bytScanLine(intLinePos + 0) = 0
                        bytScanLine(intLinePos + 1) = 0
                        bytScanLine(intLinePos + 2) = 0
                    End If

                    intLinePos += 3
                Next
                ' The full stride is copied to the start of row y, at Scan0 plus y times Stride.
                Marshal.Copy(bytScanLine, 0, bdBitmapdata.Scan0 + y * bdBitmapdata.Stride, bytScanLine.Length)
            Next

            ' The pixels written through Scan0 are committed to the Bitmap only once it is
            ' unlocked.
            bmpBitmap.UnlockBits(bdBitmapdata)

            Return bmpBitmap
        End Function

    End Class

    ''' <summary>
    ''' One printable character together with the style flags that were in force when it was queued.
    ''' </summary>
    Public Class Character
        Public Property Character As Char
        Public Property Wide As Boolean
        Public Property High As Boolean
        Public Property Bold As Boolean
        Public Property Underline As Boolean
        Public Sub New(chrCharacter As Char, blnWide As Boolean, blnHigh As Boolean, blnBold As Boolean, blnUnderline As Boolean)
            Me.Character = chrCharacter
            Me.Wide = blnWide
            Me.High = blnHigh
            Me.Bold = blnBold
            Me.Underline = blnUnderline
        End Sub
    End Class

End Class
