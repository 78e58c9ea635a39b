Imports System.Drawing
Imports System.Windows.Forms
Imports Valtatia.Barcoding.Rendering
Imports Valtatia.POS.ReceiptEntities

Namespace POS.ReceiptRendering
    ''' <summary>
    ''' Draws a receipt, as broken into entities, to one image the width of the paper: text in the
    ''' receipt font, wrapped at the paper edge; barcodes as centred GS1-128; bitmaps shrunk to the
    ''' paper and aligned. A logo stored in a printer has no image here and takes no space.
    ''' </summary>
    Public Class ReceiptRenderer
        ''' <summary>
        ''' Every barcode row is this many dots high, whatever its text.
        ''' </summary>
        Private Const BARCODE_HEIGHT_DOTS As Integer = 60

        ''' <summary>
        ''' One character position, holding the style that was in force when it was added.
        ''' </summary>
        Private Class Cell
            Public Character As Char
            Public Bold As Boolean
            Public Underline As Boolean
            Public Wide As Boolean
        End Class

        ''' <summary>A printed row: a line of text cells or an image the paper width.</summary>
        Private Class Row
            ''' <summary>
            ''' Exactly one of Cells and Image is set: text rows fill Cells, barcode and bitmap rows
            ''' fill Image, and drawing decides by checking Image.
            ''' </summary>
            Public Cells As List(Of Cell)
            Public Image As Bitmap
        End Class

        ''' <summary>
        ''' Works in two passes. First the entities become rows, with the style flags carried from
        ''' one entity to the next; then the row heights are summed and every row is drawn on one
        ''' white bitmap. Entity types not matched below, such as stored logos, add nothing. The row
        ''' images are disposed in Finally, so the caller owns only the returned bitmap.
        ''' </summary>
        Public Shared Function Render(lstEntities As List(Of ReceiptEntity), rfFont As ReceiptFont, intWidthPixels As Integer) As Bitmap
            Dim lstRows As New List(Of Row)
            Dim lstLine As New List(Of Cell)
            Dim intLineWidth As Integer = 0
            Dim blnBold, blnUnderline, blnWide As Boolean

            ' Closes the current line. With blnKeepEmpty an empty line still becomes a row, which
            ' is how blank lines in the text keep their height. Wrapping and images pass False, so
            ' they never add an empty row.
            Dim EndLine = Sub(blnKeepEmpty As Boolean)
                              If blnKeepEmpty OrElse lstLine.Count > 0 Then lstRows.Add(New Row With {.Cells = lstLine})
                              lstLine = New List(Of Cell)
                              intLineWidth = 0
                          End Sub

            Try
                For Each reEntity As ReceiptEntity In lstEntities
                    Select Case reEntity.GetType()
                        Case GetType(ReceiptEntityText)
                            Dim strText As String = DirectCast(reEntity, ReceiptEntityText).Text
                            For i As Integer = 0 To strText.Length - 1
                                Dim chrChar As Char = strText(i)
                                ' A lone LF or CR ends a line; a CR followed by LF is skipped so
                                ' that the LF ends it once. For example "a", CRLF, CRLF, "b" gives
                                ' the rows a, empty, b.
                                If chrChar = vbLf Then
                                    EndLine(True)
                                ElseIf chrChar = vbCr Then
                                    If i + 1 >= strText.Length OrElse strText(i + 1) <> vbLf Then EndLine(True)
                                Else
                                    Dim intCellWidth As Integer = If(blnWide, rfFont.CharWidth * 2, rfFont.CharWidth)
                                    ' Wraps before a character that would pass the paper edge,
                                    ' e.g. 576 dots in the 12-dot font hold 48 cells, or 24 wide
                                    ' ones. The Count check still puts a cell wider than the paper
                                    ' on a line of its own.
                                    If intLineWidth + intCellWidth > intWidthPixels AndAlso lstLine.Count > 0 Then EndLine(False)
                                    lstLine.Add(New Cell With {.Character = chrChar, .Bold = blnBold, .Underline = blnUnderline, .Wide = blnWide})
                                    intLineWidth += intCellWidth
                                End If
                            Next
                        ' Each style stays on until a Normal entity, which turns all three off
                        ' together.
                        Case GetType(ReceiptEntityBold)
                            blnBold = True
                        Case GetType(ReceiptEntityUnderline)
                            blnUnderline = True
                        Case GetType(ReceiptEntityWide)
                            blnWide = True
                        Case GetType(ReceiptEntityNormal)
                            blnBold = False
                            blnUnderline = False
                            blnWide = False
                        Case GetType(ReceiptEntityBarcode)
                            ' Pending text is closed as its own row so the barcode starts on a
                            ' fresh line; an empty pending line adds nothing.
                            EndLine(False)
                            lstRows.Add(New Row With {.Image = DrawBarcode(DirectCast(reEntity, ReceiptEntityBarcode).Text, intWidthPixels)})
                        Case GetType(ReceiptEntityBitmap)
                            ' A bitmap entity with no image gives Nothing and is skipped without
                            ' breaking the current line.
                            Dim bmpImage As Bitmap = DrawBitmap(DirectCast(reEntity, ReceiptEntityBitmap), intWidthPixels)
                            If bmpImage IsNot Nothing Then
                                EndLine(False)
                                lstRows.Add(New Row With {.Image = bmpImage})
                            End If
                    End Select
                Next
                ' Keeps the trailing text that had no line break.
                EndLine(False)

                ' Each text row is one CharHeight high, since DoubleHigh is never passed when
                ' drawing. For example, 10 text rows at 24 dots and one 60-dot barcode give 300
                ' pixels. Math.Max keeps the bitmap at least one pixel high when there are no
                ' rows.
                Dim intHeight As Integer = lstRows.Sum(Function(r) If(r.Image Is Nothing, rfFont.CharHeight, r.Image.Height))
                Dim bmpReceipt As New Bitmap(intWidthPixels, Math.Max(1, intHeight), Imaging.PixelFormat.Format24bppRgb)
                Using gCanvas As Graphics = Graphics.FromImage(bmpReceipt)
                    gCanvas.Clear(Color.White)
                    Dim intY As Integer = 0
                    For Each rRow As Row In lstRows
                        If rRow.Image IsNot Nothing Then
                            ' Image rows are already the paper width, so they are drawn as they
                            ' are.
                            gCanvas.DrawImageUnscaled(rRow.Image, 0, intY)
                            intY += rRow.Image.Height
                        Else
                            Dim intX As Integer = 0
                            For Each cCell As Cell In rRow.Cells
                                rfFont.DrawCharacter(gCanvas, cCell.Character, intX, intY, cCell.Bold, cCell.Underline, cCell.Wide, False)
                                ' Advances by the same widths used when wrapping, so a wide cell
                                ' takes two character positions.
                                intX += If(cCell.Wide, rfFont.CharWidth * 2, rfFont.CharWidth)
                            Next
                            intY += rfFont.CharHeight
                        End If
                    Next
                End Using
                Return bmpReceipt
            Finally
                ' Row images are only needed while drawing, so each is disposed, also when an
                ' exception leaves Render early.
                For Each rRow As Row In lstRows
                    rRow.Image?.Dispose()
                Next
            End Try
        End Function

        ''' <summary>The barcode centred on a white row, each module as many dots wide as fit (one to three).</summary>
        Private Shared Function DrawBarcode(strText As String, intWidthPixels As Integer) As Bitmap
            ' The bytes are read as modules, lowest bit of each byte first, and a set bit is drawn
            ' as a black bar.
            Dim abytBits As Byte() = RendererEAN128.GetBarcodeBits(strText)
            Dim intModules As Integer = abytBits.Length * 8
            ' Each module takes as many whole dots as fit, clamped to one to three. For example,
            ' 576 dots and 160 modules give 3, and 576 and 240 give 2. When one dot each does not
            ' fit, the code runs past the right edge and is cut off.
            Dim intModuleWidth As Integer = Math.Max(1, Math.Min(3, intWidthPixels \ intModules))
            ' Centres the code, e.g. 576 - 160 * 3 = 96 leaves 48 dots on each side; Max keeps a
            ' code that is too wide at the left edge.
            Dim intLeft As Integer = Math.Max(0, (intWidthPixels - intModules * intModuleWidth) \ 2)
            Dim bmpBarcode As New Bitmap(intWidthPixels, BARCODE_HEIGHT_DOTS, Imaging.PixelFormat.Format24bppRgb)
            Using gBarcode As Graphics = Graphics.FromImage(bmpBarcode)
                gBarcode.Clear(Color.White)
                For i As Integer = 0 To intModules - 1
                    If (abytBits(i \ 8) And (1 << (i Mod 8))) <> 0 Then
                        gBarcode.FillRectangle(Brushes.Black, intLeft + i * intModuleWidth, 0, intModuleWidth, BARCODE_HEIGHT_DOTS)
                    End If
                Next
            End Using
            Return bmpBarcode
        End Function

        ''' <summary>
        ''' The entity's image at its Width x Height, shrunk to the paper keeping its shape, aligned on
        ''' a white row; Nothing when it has no image.
        ''' </summary>
        Private Shared Function DrawBitmap(rebEntity As ReceiptEntityBitmap, intWidthPixels As Integer) As Bitmap
            If rebEntity.Bitmap Is Nothing Then Return Nothing
            ' A Width or Height of zero or less falls back to the image's own size.
            Dim intWidth As Integer = If(rebEntity.Width > 0, rebEntity.Width, rebEntity.Bitmap.Width)
            Dim intHeight As Integer = If(rebEntity.Height > 0, rebEntity.Height, rebEntity.Bitmap.Height)
            ' Only images wider than the paper are scaled, keeping their shape: for example 800 x
            ' 200 on 576 dots becomes 576 x 144. Narrower images are never enlarged.
            If intWidth > intWidthPixels Then
                intHeight = CInt(intHeight * intWidthPixels / intWidth)
                intWidth = intWidthPixels
            End If
            ' A size of zero or less, including a height that rounds down to 0, gives Nothing so
            ' the entity is skipped.
            If intWidth <= 0 OrElse intHeight <= 0 Then Return Nothing
            Dim intLeft As Integer
            ' Left, and any other alignment, leaves intLeft at 0.
            Select Case rebEntity.Alignment
                Case HorizontalAlignment.Center : intLeft = (intWidthPixels - intWidth) \ 2
                Case HorizontalAlignment.Right : intLeft = intWidthPixels - intWidth
            End Select
            Dim bmpRow As New Bitmap(intWidthPixels, intHeight, Imaging.PixelFormat.Format24bppRgb)
            Using gRow As Graphics = Graphics.FromImage(bmpRow)
                gRow.Clear(Color.White)
                ' Stretches the image to the computed rectangle, which also applies any Width and
                ' Height given on the entity.
                gRow.DrawImage(rebEntity.Bitmap, New Rectangle(intLeft, 0, intWidth, intHeight))
            End Using
            Return bmpRow
        End Function
    End Class
End Namespace
