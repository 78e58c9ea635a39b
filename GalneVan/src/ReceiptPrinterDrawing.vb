Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports Valtatia.Barcoding

Partial Public Class ReceiptPrinterEmulator
    ''' <summary>
    ''' Base of the drawable row types; Generate builds every row, and consumers tell rows apart by
    ''' their concrete type.
    ''' </summary>
    Private MustInherit Class ReceiptPrinterDrawing
        ''' <summary>
        ''' Commands must arrive in stream order, because text mode and barcode height are state
        ''' carried from earlier commands into later ones. intWidthDots is the paper width in dots
        ''' and intCharWidth the cell width used for wrapping; the result lists rows from top to
        ''' bottom.
        ''' </summary>
        Public Shared Function Generate(ByVal lstEntities As List(Of ReceiptPrinterCommand), ByVal intWidthDots As Integer, ByVal intCharWidth As Integer) As List(Of ReceiptPrinterDrawing)
            ' Characters of the line being built. When a line closes this list becomes that row's
            ' Characters, so a new list is created each time instead of clearing it, which would
            ' empty the row just added.
            Dim lstCharacters As New List(Of Character)
            Dim lstResult As New List(Of ReceiptPrinterDrawing)

            lstResult.Clear()

            ' Right edge, in dots, of the last character placed on the current line; only the wrap
            ' check reads it.
            Dim intCurrentX As Integer = 0
            Dim blnCurrentWide As Boolean = False
            Dim blnCurrentHigh As Boolean = False
            Dim blnCurrentBold As Boolean = False
            Dim blnCurrentUnderline As Boolean = False
            ' Stays zero until a barcode-height command arrives, so a barcode before one produces
            ' a row with no dot lines.
            Dim intCurrentBarcodeHeight As Integer = 0

            For Each rpEntity As ReceiptPrinterCommand In lstEntities
                Select Case (rpEntity.GetType())
                    Case GetType(ReceiptPrinterCommandReset)
                        ' A reset discards every row produced so far, not only the mode state, so
                        ' only output after the last reset is drawn; pending characters are
                        ' dropped too.
                        lstResult.Clear()
                        lstCharacters = New List(Of Character)()

                        intCurrentX = 0
                        blnCurrentWide = False
                        blnCurrentHigh = False
                        blnCurrentBold = False
                        blnCurrentUnderline = False

                        intCurrentBarcodeHeight = 0

                    Case GetType(ReceiptPrinterCommandCRLF)
                        ' Adds the line even when it is empty, so consecutive breaks yield blank
                        ' rows of one character height each.
                        lstResult.Add(New ReceiptPrinterDrawingTextLine() With {.Characters = lstCharacters})

                        lstCharacters = New List(Of Character)()

                        intCurrentX = 0

                    Case GetType(ReceiptPrinterCommandSetTextMode)
                        ' Set keeps the previous value.
                        Dim rpsstm As ReceiptPrinterCommandSetTextMode = CType(rpEntity, ReceiptPrinterCommandSetTextMode)

                        ' Each property is nullable, and If(x, y) yields y when x is Nothing, so a
                        ' command that sets only underline or only bold leaves the other
                        ' attributes alone, while the text-mode sequence sets all four. Example:
                        ' after bold is turned on, an underline-only command keeps bold on.
                        blnCurrentBold = If(rpsstm.Bold, blnCurrentBold)
                        blnCurrentHigh = If(rpsstm.DoubleHigh, blnCurrentHigh)
                        blnCurrentWide = If(rpsstm.DoubleWide, blnCurrentWide)
                        blnCurrentUnderline = If(rpsstm.Underline, blnCurrentUnderline)

                    Case GetType(ReceiptPrinterCommandPrintLogo)
                        Dim rpplLogo As ReceiptPrinterCommandPrintLogo = CType(rpEntity, ReceiptPrinterCommandPrintLogo)

                        ' Closes any partial line first so the placeholder sits on its own row;
                        ' cut, bitmap and barcode do the same before adding their rows.
                        If (lstCharacters.Count > 0) Then
                            lstResult.Add(New ReceiptPrinterDrawingTextLine() With {.Characters = lstCharacters})

                            lstCharacters = New List(Of Character)()

                            intCurrentX = 0
                        End If

                        ' The logo appears as an unstyled placeholder text line rather than image
                        ' data; Index and the scaling flags are not read here.
                        lstResult.Add(StringToTextLine("[LOGO_IMG]"))

                    Case GetType(ReceiptPrinterCommandCut)
                        If (lstCharacters.Count > 0) Then
                            lstResult.Add(New ReceiptPrinterDrawingTextLine() With {.Characters = lstCharacters})

                            lstCharacters = New List(Of Character)()

                            intCurrentX = 0
                        End If

                        ' The cut likewise becomes a placeholder text line; FeedLines is not read.
                        lstResult.Add(StringToTextLine("[CUT]"))

                    Case GetType(ReceiptPrinterCommandBitmap)
                        Dim bDraw As ReceiptPrinterCommandBitmap = CType(rpEntity, ReceiptPrinterCommandBitmap)

                        If (lstCharacters.Count > 0) Then
                            lstResult.Add(New ReceiptPrinterDrawingTextLine() With {.Characters = lstCharacters})

                            lstCharacters = New List(Of Character)()

                            intCurrentX = 0
                        End If

                        ' Bitmap rows are always intWidthDots bytes wide; see GenerateBitmap.
                        lstResult.Add(GenerateBitmap(bDraw, intWidthDots))

                    Case GetType(ReceiptPrinterCommandCharOutput)
                        Dim strText As String = CType(rpEntity, ReceiptPrinterCommandCharOutput).Text

                        For Each chrCharacter As Char In strText
                            ' The wrap check counts every character as one cell of intCharWidth.
                            ' E.g. with 576 dots and 12-dot cells, 48 fit and the 49th starts a
                            ' new line, in its first cell.
                            Dim intNewX As Integer = intCurrentX + intCharWidth

                            ' The strict comparison lets a cell that ends exactly on the last dot
                            ' stay on the current line; only a cell that overflows closes the
                            ' line.
                            If (intNewX > intWidthDots) Then
                                lstResult.Add(New ReceiptPrinterDrawingTextLine() With {.Characters = lstCharacters})

                                lstCharacters = New List(Of Character)()

                                ' The new line already holds this character, so its right edge is
                                ' one cell in.
                                intNewX = intCharWidth
                            End If

                            intCurrentX = intNewX

                            ' Each character captures the mode flags in force at this moment;
                            ' later mode commands do not change characters already placed.
                            lstCharacters.Add(New Character(chrCharacter, blnCurrentWide, blnCurrentHigh, blnCurrentBold, blnCurrentUnderline))
                        Next chrCharacter

                    Case GetType(ReceiptPrinterCommandBarcodeHeight)
                        Dim rpbhHeight As ReceiptPrinterCommandBarcodeHeight = CType(rpEntity, ReceiptPrinterCommandBarcodeHeight)

                        ' The height stays in force for every later barcode until it is changed or
                        ' a reset clears it.
                        intCurrentBarcodeHeight = rpbhHeight.Height

                    Case GetType(ReceiptPrinterCommandBarcode)
                        Dim bCommand As ReceiptPrinterCommandBarcode = CType(rpEntity, ReceiptPrinterCommandBarcode)

                        If (lstCharacters.Count > 0) Then
                            lstResult.Add(New ReceiptPrinterDrawingTextLine() With {.Characters = lstCharacters})

                            lstCharacters = New List(Of Character)()

                            intCurrentX = 0
                        End If

                        lstResult.Add(GenerateBarcode(bCommand, intWidthDots, intCurrentBarcodeHeight))
                End Select
            Next rpEntity

            ' Text not followed by a line break is still emitted as the final line.
            If (lstCharacters.Count > 0) Then
                lstResult.Add(New ReceiptPrinterDrawingTextLine() With {.Characters = lstCharacters})
            End If

            Return lstResult
        End Function

        ''' <summary>
        ''' Builds an unstyled line from a literal string; it bypasses the wrap logic in Generate.
        ''' </summary>
        Private Shared Function StringToTextLine(ByVal strText As String) As ReceiptPrinterDrawingTextLine
            Dim rpdtlResult As New ReceiptPrinterDrawingTextLine()

            rpdtlResult.Characters = New List(Of Character)()

            For Each chrCharacter As Char In strText
                rpdtlResult.Characters.Add(New Character(chrCharacter, False, False, False, False))
            Next chrCharacter

            Return rpdtlResult
        End Function

        ''' <summary>
        ''' Produces intBarcodeHeight identical rows of intWidthDots bytes, 0x00 for a black dot and
        ''' 0xFF for white. The bar pattern comes from RendererEAN128.GetBarcodeBits in the imported
        ''' barcoding library. Its bytes are read least significant bit first, one bit per dot from
        ''' the left edge. BarType is not consulted.
        ''' </summary>
        Private Shared Function GenerateBarcode(ByVal bBarcode As ReceiptPrinterCommandBarcode, ByVal intWidthDots As Integer, ByVal intBarcodeHeight As Integer) As ReceiptPrinterDrawingBitmapLine
            Dim lstLines As New List(Of Byte())

            Dim abytBarcodeBits() As Byte = Rendering.RendererEAN128.GetBarcodeBits(bBarcode.Text)

            For intLine As Integer = 0 To (intBarcodeHeight - 1)
                Dim abytLine(0 To intWidthDots - 1) As Byte

                ' Rows start white so dots right of the barcode stay blank.
                For intLinePos As Integer = 0 To (abytLine.Length - 1)
                    abytLine(intLinePos) = &HFF
                Next intLinePos

                Dim intPos As Integer = 0
                Dim intBarcodeBit As Integer = 0

                For intBarcodeByte As Integer = 0 To (abytBarcodeBits.Length - 1)
                    For intBit As Integer = 0 To 7
                        ' Bits at or past the paper width are skipped without advancing intPos, so
                        ' a barcode wider than the paper is cut off at the right edge rather than
                        ' writing past the row.
                        If ((intBarcodeByte * 8) + intBit < intWidthDots) Then
                            ' Example: a first byte of 0x05 has bits 0 and 2 set, so dots 0 and 2
                            ' are black and dots 1 and 3 to 7 white.
                            If ((abytBarcodeBits(intBarcodeBit) And (1 << intBit)) <> 0) Then
                                abytLine(intPos) = &H0
                            Else
                                abytLine(intPos) = &HFF
                            End If

                            intPos += 1
                        End If
                    Next intBit

                    ' Steps once per byte, so it always indexes the same byte as intBarcodeByte.
                    intBarcodeBit += 1
                Next intBarcodeByte

                lstLines.Add(abytLine)
            Next intLine

            Return New ReceiptPrinterDrawingBitmapLine() With {.BitmapLines = lstLines}
        End Function

        ''' <summary>
        ''' Unpacks the raster into rows of intWidthDots bytes, 0x00 black and 0xFF white. Bytes
        ''' holds the image row by row, WidthBytes per row, and bit 7 of each byte is its leftmost
        ''' dot. DoubleWide and DoubleHigh are not applied.
        ''' </summary>
        Private Shared Function GenerateBitmap(ByVal bBitmap As ReceiptPrinterCommandBitmap, ByVal intWidthDots As Integer) As ReceiptPrinterDrawingBitmapLine
            Dim lstLines As New List(Of Byte())

            ' Never reset between rows, so it walks Bytes sequentially and row r starts at r ×
            ' WidthBytes; with 72 bytes per row, row 2 starts at byte 144.
            Dim intBitmapPos As Integer

            For intLine As Integer = 0 To (bBitmap.Height - 1)
                Dim abytLine(0 To intWidthDots - 1) As Byte

                ' Rows start white and only set bits are painted black, so clear bits and dots
                ' right of the image stay white.
                For intLinePos As Integer = 0 To (abytLine.Length - 1)
                    abytLine(intLinePos) = &HFF
                Next intLinePos

                Dim intLinePos2 As Integer = 0

                For intBitmapByte As Integer = 0 To bBitmap.WidthBytes - 1
                    ' Walks from bit 7 down so the high bit lands on the first dot of the byte; a
                    ' byte of 0x80 blackens only that first dot.
                    For intBitmapBit As Integer = 7 To 0 Step -1
                        If ((intBitmapByte * 8) + intBitmapBit < intWidthDots) Then
                            If ((bBitmap.Bytes(intBitmapPos) And (1 << intBitmapBit)) <> 0) Then
                                abytLine(intLinePos2) = &H0
                            End If

                            intLinePos2 += 1
                        End If
                    Next intBitmapBit

                    ' Advances once per source byte whether or not its dots were written, keeping
                    ' the next row aligned with Bytes.
                    intBitmapPos += 1
                Next intBitmapByte

                lstLines.Add(abytLine)
            Next intLine

            Return New ReceiptPrinterDrawingBitmapLine() With {.BitmapLines = lstLines}
        End Function
    End Class

    ''' <summary>
    ''' One row of text as closed by Generate; Characters may be empty for a blank line.
    ''' </summary>
    Private Class ReceiptPrinterDrawingTextLine
        Inherits ReceiptPrinterDrawing

        Public Property Characters As List(Of Character)

        ''' <summary>
        ''' Row text without styling, useful when inspecting the row list.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return String.Join("", Characters.Select(Function(c) c.Character))
        End Function
    End Class

    ''' <summary>
    ''' A block of dot rows; each array is one pixel row with one byte per dot.
    ''' </summary>
    Private Class ReceiptPrinterDrawingBitmapLine
        Inherits ReceiptPrinterDrawing

        Public Property BitmapLines As List(Of Byte())

        ''' <summary>
        ''' Renders the rows as a 24-bit image whose width is the longest row and whose height is
        ''' the row count. Bytes above 0x7F become white pixels and the rest black, each written as
        ''' three equal colour bytes. Each row is assembled in a stride-sized buffer and copied into
        ''' the locked pixel memory, and UnlockBits runs before the bitmap is returned.
        ''' </summary>
        Public Function ToBitmap() As Bitmap
            Dim intMaxWidth As Integer

            For Each abytBitmapLine As Byte() In BitmapLines
                If (abytBitmapLine.Count() > intMaxWidth) Then
                    intMaxWidth = abytBitmapLine.Count()
                End If
            Next

            Dim bmpResult As New Bitmap(intMaxWidth, BitmapLines.Count(), Imaging.PixelFormat.Format24bppRgb)

            Dim bmdData As BitmapData = bmpResult.LockBits(New Rectangle(0, 0, bmpResult.Width, bmpResult.Height), ImageLockMode.WriteOnly, Imaging.PixelFormat.Format24bppRgb)

            ' Sized to Stride, which can exceed width × 3 because scan lines are padded to four
            ' bytes; a width of 575 needs 1725 bytes but has a stride of 1728. The buffer is
            ' reused for every row.
            Dim abytLine(bmdData.Stride - 1) As Byte

            For intLine As Integer = 0 To (BitmapLines.Count - 1)
                Dim abytBitmapLine As Byte() = BitmapLines(intLine)

                Dim intPos As Integer = 0

                For intBitmapPos As Integer = 0 To abytBitmapLine.Length - 1
                    If (abytBitmapLine(intBitmapPos) > &H7F) Then
                        abytLine(intPos + 0) = &HFF
                        abytLine(intPos + 1) = &HFF
                        abytLine(intPos + 2) = &HFF
                    Else
                        abytLine(intPos + 0) = &H0
                        abytLine(intPos + 1) = &H0
                        abytLine(intPos + 2) = &H0
                    End If

                    intPos += 3
                Next intBitmapPos

                ' Scan0 plus intLine × Stride is the start of scan line intLine; copying the whole
                ' stride also fills the padding bytes.
                Marshal.Copy(abytLine, 0, bmdData.Scan0 + (intLine * bmdData.Stride), abytLine.Length)
            Next intLine

            bmpResult.UnlockBits(bmdData)

            Return bmpResult
        End Function
    End Class

    ''' <summary>
    ''' One glyph with the style flags in force when it was emitted; DrawReceipt uses Wide for the
    ''' horizontal advance and High for the row height.
    ''' </summary>
    Private Class Character
        Public Property Character As Char
        Public Property Wide As Boolean
        Public Property High As Boolean
        Public Property Bold As Boolean
        Public Property Underline As Boolean

        Public Sub New(ByVal chrCharacter As Char, ByVal blnWide As Boolean, ByVal blnHigh As Boolean, ByVal blnBold As Boolean, ByVal blnUnderline As Boolean)
            Me.Character = chrCharacter

            Me.Wide = blnWide
            Me.High = blnHigh
            Me.Bold = blnBold
            Me.Underline = blnUnderline
        End Sub
    End Class

    ''' <summary>
    ''' Merges consecutive printable bytes into a single text command, so Generate receives runs
    ''' instead of single characters. A flush must come before any command that affects following
    ''' text; otherwise text received earlier would land after that command and take its style.
    ''' </summary>
    Private Class ReceiptPrinterCommandBuilder
        Private m_sbTextBuffer As New StringBuilder()
        Private m_lstOutput As New List(Of ReceiptPrinterCommand)

        Public Sub AppendText(ByVal strText As String)
            m_sbTextBuffer.Append(strText)
        End Sub

        Public Sub FlushText()
            If (m_sbTextBuffer.Length > 0) Then
                m_lstOutput.Add(New ReceiptPrinterCommandCharOutput() With {.Text = m_sbTextBuffer.ToString()})
                m_sbTextBuffer.Clear()
            End If
        End Sub

        ''' <summary>
        ''' Adds a line break only when text was pending, so a logo, cut, barcode or bitmap right
        ''' after a break, or at the start, adds no blank row.
        ''' </summary>
        Public Sub FlushTextNewLine()
            If (m_sbTextBuffer.Length > 0) Then
                m_lstOutput.Add(New ReceiptPrinterCommandCharOutput() With {.Text = m_sbTextBuffer.ToString()})
                m_sbTextBuffer.Clear()

                m_lstOutput.Add(New ReceiptPrinterCommandCRLF())
            End If
        End Sub

        Public Sub AddEntity(ByVal reEntitiy As ReceiptPrinterCommand)
            m_lstOutput.Add(reEntitiy)
        End Sub

        ''' <summary>
        ''' Flushes remaining text without a break and returns the builder's own list rather than a
        ''' copy.
        ''' </summary>
        Public Function GetList() As List(Of ReceiptPrinterCommand)
            If (m_sbTextBuffer.Length > 0) Then
                m_lstOutput.Add(New ReceiptPrinterCommandCharOutput() With {.Text = m_sbTextBuffer.ToString()})
                m_sbTextBuffer.Clear()
            End If

            Return m_lstOutput
        End Function
    End Class

    ''' <summary>
    ''' Base of the parsed command types; Parse is the entry point that builds them from raw bytes.
    ''' </summary>
    Private MustInherit Class ReceiptPrinterCommand
        ''' <summary>
        ''' Handlers read their parameter bytes from the same stream, so the loop resumes right
        ''' after each complete sequence. CR (0x0D) becomes a line break while LF (0x0A) and tab are
        ''' dropped, so a CR LF pair yields one break. Every other byte, including unrecognised
        ''' control bytes, is appended as text through Chr, which maps bytes above 127 through the
        ''' current ANSI code page.
        ''' </summary>
        Public Shared Function Parse(ByVal abytReceiptData() As Byte) As List(Of ReceiptPrinterCommand)
            Dim rbBuilder As New ReceiptPrinterCommandBuilder()
            Dim bytByte As Byte

            Using msStream As New MemoryStream(abytReceiptData)
                Do Until (msStream.Position >= msStream.Length)
                    bytByte = CType(msStream.ReadByte(), Byte)

                    Select Case bytByte
                        Case &HD '13
                            rbBuilder.FlushText()

                            rbBuilder.AddEntity(New ReceiptPrinterCommandCRLF())
                        Case &H1B '27
                            Handle1B(msStream, rbBuilder)
                        Case &H1C '28
                            Handle1C(msStream, rbBuilder)
                        Case &H1D '29
                            Handle1D(msStream, rbBuilder)
                        Case &HA, &H9
                            ' Null
                        Case Else
                            rbBuilder.AppendText(Chr(bytByte))
                    End Select
                Loop
            End Using

            Return rbBuilder.GetList()
        End Function

        ''' <summary>
        ''' Decodes the byte after 0x1B; second bytes not listed are consumed and ignored, and the
        ''' bytes after them go back through the main Parse loop.
        ''' </summary>
        Private Shared Sub Handle1B(ByVal msStream As MemoryStream, ByVal rbBuilder As ReceiptPrinterCommandBuilder)
            Dim bytByte As Byte = CType(msStream.ReadByte(), Byte)

            Select Case bytByte
                Case &H21 ' ! text mode
                    rbBuilder.FlushText()

                    bytByte = CType(msStream.ReadByte(), Byte)

                    Dim rpsstm As New ReceiptPrinterCommandSetTextMode()
                    ' Bit 3 is bold, bit 4 double height, bit 5 double width and bit 7 underline.
                    ' All four are always set, so a zero byte turns every attribute off. Example:
                    ' 0x38 gives bold, double height and double width without underline.
                    rpsstm.Bold = (bytByte And (1 << 3)) <> 0
                    rpsstm.DoubleHigh = (bytByte And (1 << 4)) <> 0
                    rpsstm.DoubleWide = (bytByte And (1 << 5)) <> 0
                    rpsstm.Underline = (bytByte And (1 << 7)) <> 0

                    rbBuilder.AddEntity(rpsstm)
                Case &H2D ' - underline mode (single byte)
                    rbBuilder.FlushText()

                    bytByte = CType(msStream.ReadByte(), Byte)

                    Dim rpsstm As New ReceiptPrinterCommandSetTextMode()
                    ' The byte converts to Boolean as nonzero-is-true, so any nonzero value turns
                    ' underline on; the other properties stay Nothing and keep their current
                    ' values.
                    rpsstm.Underline = bytByte

                    rbBuilder.AddEntity(rpsstm)
                Case &H40 ' @ reset
                    ' Pending text is closed with a line break before the reset command.
                    rbBuilder.FlushTextNewLine()

                    rbBuilder.AddEntity(New ReceiptPrinterCommandReset())
                Case &H45 ' E bold mode
                    rbBuilder.FlushText()

                    bytByte = CType(msStream.ReadByte(), Byte)

                    Dim rpsstm As New ReceiptPrinterCommandSetTextMode()
                    ' Same nonzero-is-true conversion as the underline sequence.
                    rpsstm.Bold = bytByte

                    rbBuilder.AddEntity(rpsstm)
                Case &H61 ' a align
                    rbBuilder.FlushText()

                    ' The alignment parameter is read and discarded; every line is drawn from the
                    ' left edge.
                    msStream.ReadByte()
                Case Else
            End Select
        End Sub

        ''' <summary>
        ''' Only the logo sequence is recognised after 0x1C; other second bytes are consumed and
        ''' ignored.
        ''' </summary>
        Private Shared Sub Handle1C(ByVal msStream As MemoryStream, ByVal rbBuilder As ReceiptPrinterCommandBuilder)
            Dim bytByte As Byte = CType(msStream.ReadByte(), Byte)

            Select Case bytByte
                Case &H70 ' p print logo
                    rbBuilder.FlushTextNewLine()

                    ' Two parameter bytes follow: the logo index, then a mode byte whose bit 0 is
                    ' double width and bit 1 double height.
                    bytByte = CType(msStream.ReadByte(), Byte)

                    Dim bytNewByte As Byte = CType(msStream.ReadByte(), Byte)

                    Dim rpplLogo As New ReceiptPrinterCommandPrintLogo()
                    rpplLogo.Index = bytByte
                    rpplLogo.DoubleWide = (bytNewByte And &H1) <> 0
                    rpplLogo.DoubleHigh = (bytNewByte And &H2) <> 0

                    rbBuilder.AddEntity(rpplLogo)
            End Select
        End Sub

        Private Shared Sub Handle1D(ByVal msStream As MemoryStream, ByVal rbBuilder As ReceiptPrinterCommandBuilder)
            Dim bytByte As Byte = CType(msStream.ReadByte(), Byte)

            Select Case bytByte
                Case &H48 ' H Humanreadable
                    ' The human-readable setting is consumed but not stored.
                    msStream.ReadByte()
                Case &H56 ' V Cut
                    rbBuilder.FlushTextNewLine()

                    Dim bytTemp As Byte = CType(msStream.ReadByte(), Byte)

                    ' Modes 0, 1, 48 and 49 take no further byte; any other mode is followed by a
                    ' feed count, so mode 66 followed by 3 gives FeedLines 3.
                    If (bytTemp = 0 Or bytTemp = 1 Or bytTemp = 48 Or bytTemp = 49) Then
                        rbBuilder.AddEntity(New ReceiptPrinterCommandCut())
                    Else
                        Dim bytNewLines As Byte = CType(msStream.ReadByte(), Byte)
                        rbBuilder.AddEntity(New ReceiptPrinterCommandCut() With {.FeedLines = bytNewLines})
                    End If
                Case &H66 ' f
                    msStream.ReadByte()
                Case &H68 ' h
                    bytByte = CType(msStream.ReadByte(), Byte)

                    ' Height is in dot rows; GenerateBarcode emits one row per unit.
                    rbBuilder.AddEntity(New ReceiptPrinterCommandBarcodeHeight() With {.Height = bytByte})
                Case &H6B ' k barcode
                    rbBuilder.FlushTextNewLine()

                    ' A barcode-type byte comes first, then a length byte n, then exactly n data
                    ' bytes read as characters.
                    bytByte = CType(msStream.ReadByte(), Byte)

                    Dim bytNewByte As Byte = CType(msStream.ReadByte(), Byte)

                    Dim strText As String = ReadChars(msStream, bytNewByte)

                    rbBuilder.AddEntity(New ReceiptPrinterCommandBarcode() With {.BarType = bytByte, .Text = strText})
                Case &H76 ' v print bitmap
                    rbBuilder.FlushTextNewLine()

                    bytByte = CType(msStream.ReadByte(), Byte)

                    ' Only the 0x30 form is decoded; for any other form just that one byte is
                    ' consumed.
                    If (bytByte = &H30) Then
                        Dim rpcbBitmap As New ReceiptPrinterCommandBitmap()

                        bytByte = CType(msStream.ReadByte(), Byte)

                        rpcbBitmap.DoubleWide = (bytByte And &H1) <> 0
                        rpcbBitmap.DoubleHigh = (bytByte And &H2) <> 0
                        ' Width in bytes and height in rows are little-endian 16-bit values, the
                        ' low byte first since the operands of Or are evaluated left to right. For
                        ' example, 0x48 0x00 gives 72 bytes (576 dots) and 0x40 0x01 gives 320
                        ' rows.
                        rpcbBitmap.WidthBytes = msStream.ReadByte() Or (msStream.ReadByte() << 8)
                        rpcbBitmap.Height = msStream.ReadByte() Or (msStream.ReadByte() << 8)
                        ' CLng keeps the product from overflowing Integer; 65535 × 65535 would
                        ' overflow. If fewer bytes remain than the raster needs, the position
                        ' jumps to the end, so Parse finishes without adding a bitmap command.
                        If (CLng(rpcbBitmap.WidthBytes) * rpcbBitmap.Height <= msStream.Length - msStream.Position) Then
                            rpcbBitmap.Bytes = ReadBytes(msStream, rpcbBitmap.WidthBytes * rpcbBitmap.Height)

                            rbBuilder.AddEntity(rpcbBitmap)
                        Else
                            msStream.Position = msStream.Length
                        End If
                    End If
                Case &H77 ' w Barcode width
                    ' The barcode width parameter is consumed; GenerateBarcode always uses one dot
                    ' per bit.
                    msStream.ReadByte()
            End Select
        End Sub

        ''' <summary>
        ''' Maps each byte to a character with Chr, the same way Parse handles plain text.
        ''' </summary>
        Private Shared Function ReadChars(ByVal sStream As Stream, ByVal intLength As Integer) As String
            Dim sbResult As New StringBuilder()

            For intCount As Integer = 0 To intLength - 1
                sbResult.Append(Chr(sStream.ReadByte()))
            Next intCount

            Return sbResult.ToString()
        End Function

        ''' <summary>
        ''' Loops because Stream.Read may return fewer bytes than requested; at end of stream it
        ''' stops early and leaves the unread tail as zero.
        ''' </summary>
        Private Shared Function ReadBytes(ByVal sStream As Stream, ByVal intLength As Integer) As Byte()
            Dim abytResult(0 To intLength - 1) As Byte
            Dim intTotalRead As Integer

            Do Until (intTotalRead >= intLength)
                Dim intNewRead As Integer = sStream.Read(abytResult, intTotalRead, intLength - intTotalRead)

                If (intNewRead <= 0) Then
                    Exit Do
                End If

                intTotalRead += intNewRead
            Loop

            Return abytResult
        End Function
    End Class

    <DebuggerDisplay("Reset")>
    Private Class ReceiptPrinterCommandReset
        Inherits ReceiptPrinterCommand
    End Class

    <DebuggerDisplay("CrLf")>
    Private Class ReceiptPrinterCommandCRLF
        Inherits ReceiptPrinterCommand
    End Class

    ''' <summary>
    ''' A property left as Nothing means the command does not change that attribute; Generate keeps
    ''' its current value.
    ''' </summary>
    <DebuggerDisplay("TextMode: B:{Bold}, U:{Underline}, W:{DoubleWide}, H:{DoubleHigh}")>
    Private Class ReceiptPrinterCommandSetTextMode
        Inherits ReceiptPrinterCommand

        Public Property Bold As Boolean?
        Public Property DoubleHigh As Boolean?
        Public Property DoubleWide As Boolean?
        Public Property Underline As Boolean?
    End Class

    <DebuggerDisplay("Logo: {Index}")>
    Private Class ReceiptPrinterCommandPrintLogo
        Inherits ReceiptPrinterCommand

        Public Property Index As Byte
        Public Property DoubleWide As Boolean
        Public Property DoubleHigh As Boolean
    End Class

    ''' <summary>
    ''' Zero unless the cut sequence carried a feed count.
    ''' </summary>
    <DebuggerDisplay("Cut: {FeedLines}")>
    Private Class ReceiptPrinterCommandCut
        Inherits ReceiptPrinterCommand

        Public Property FeedLines As Byte
    End Class

    ''' <summary>
    ''' Bytes holds WidthBytes × Height bytes, row by row, with the high bit of each byte as its
    ''' leftmost dot.
    ''' </summary>
    <DebuggerDisplay("Bitmap: {WidthBytes} x {Height}")>
    Private Class ReceiptPrinterCommandBitmap
        Inherits ReceiptPrinterCommand

        Public Property DoubleWide As Boolean
        Public Property DoubleHigh As Boolean
        Public Property WidthBytes As Integer
        Public Property Height As Integer
        Public Property Bytes As Byte()
    End Class

    <DebuggerDisplay("Text: {Text}")>
    Private Class ReceiptPrinterCommandCharOutput
        Inherits ReceiptPrinterCommand

        Public Property Text As String
    End Class

    <DebuggerDisplay("BarHeight: {Height}")>
    Private Class ReceiptPrinterCommandBarcodeHeight
        Inherits ReceiptPrinterCommand

        Public Property Height As Byte
    End Class

    <DebuggerDisplay("Barcode: {Text}")>
    Private Class ReceiptPrinterCommandBarcode
        Inherits ReceiptPrinterCommand

        Public Property BarType As Byte
        Public Property Text As String
    End Class
End Class
