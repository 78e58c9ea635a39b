' Renders receipt bytes into one bitmap. The bytes are parsed, laid out into rows at the given
' paper width, measured for total height, then drawn onto a white canvas of exactly that size.
' MeasureHeight and DrawReceipt must give each row the same height, because the first sizes the
' canvas and the second fills it. Glyphs come from the ReceiptFont, whose CharWidth also sets
' where text wraps.
Imports Valtatia.Barcoding

Partial Public Class ReceiptPrinterEmulator
    Public Shared Function ProcessStream(ByVal abytReceiptData() As Byte, ByVal intWidthDots As Integer, ByVal rfFont As ReceiptFont) As Bitmap
        Dim lstDraw As List(Of ReceiptPrinterDrawing) = ReceiptPrinterDrawing.Generate(ReceiptPrinterCommand.Parse(abytReceiptData), intWidthDots, rfFont.CharWidth)

        Dim intFullHeight As Integer = MeasureHeight(lstDraw, rfFont.CharHeight)

        ' Math.Max keeps the height at one pixel or more; empty input yields a one-pixel white
        ' strip.
        Dim bmpResult As New Bitmap(intWidthDots, Math.Max(intFullHeight, 1), Imaging.PixelFormat.Format24bppRgb)

        Using gCanvas As Graphics = Graphics.FromImage(bmpResult)
            gCanvas.Clear(Color.White)

            DrawReceipt(gCanvas, lstDraw, rfFont)

            gCanvas.Flush()
        End Using

        Return bmpResult
    End Function

    ''' <summary>
    ''' A text row counts one character height, or two if any character in it is double-high; a
    ''' bitmap row adds one pixel per dot row. With 24-pixel characters, a plain line, a line
    ''' holding one high character and a 100-row barcode give 24 + 48 + 100 = 172.
    ''' </summary>
    Private Shared Function MeasureHeight(ByVal lstDraw As List(Of ReceiptPrinterDrawing), ByVal intCharHeight As Integer) As Integer
        Dim intHeight As Integer = 0

        For Each rpdDraw As ReceiptPrinterDrawing In lstDraw
            Select Case rpdDraw.GetType()
                Case GetType(ReceiptPrinterDrawingTextLine)
                    If (CType(rpdDraw, ReceiptPrinterDrawingTextLine).Characters.Any(Function(c) c.High)) Then
                        intHeight += intCharHeight * 2
                    Else
                        intHeight += intCharHeight
                    End If
                Case GetType(ReceiptPrinterDrawingBitmapLine)
                    intHeight += CType(rpdDraw, ReceiptPrinterDrawingBitmapLine).BitmapLines.Count
            End Select
        Next

        Return intHeight
    End Function

    Private Shared Sub DrawReceipt(ByVal gCanvas As Graphics, ByVal lstDraw As List(Of ReceiptPrinterDrawing), ByVal rfFont As ReceiptFont)
        Dim intCharWidth As Integer = rfFont.CharWidth
        Dim intCharHeight As Integer = rfFont.CharHeight
        Dim intXPos As Integer

        Dim intYPos As Integer = 0

        For Each rpDraw As ReceiptPrinterDrawing In lstDraw
            ' Every row starts at the left edge.
            intXPos = 0

            Select Case rpDraw.GetType()
                Case GetType(ReceiptPrinterDrawingTextLine)
                    Dim rptlLine As ReceiptPrinterDrawingTextLine = CType(rpDraw, ReceiptPrinterDrawingTextLine)

                    Dim intRowHeight As Integer = intCharHeight

                    For Each [cChar] As Character In rptlLine.Characters
                        DrawCharacter(gCanvas, [cChar], intXPos, intYPos, rfFont)

                        ' Wide characters advance two cells, plain ones a single cell.
                        If ([cChar].Wide) Then
                            intXPos += (intCharWidth * 2)
                        Else
                            intXPos += intCharWidth
                        End If

                        If ([cChar].High) Then
                            ' One double-high character makes the whole row double height,
                            ' matching MeasureHeight.
                            intRowHeight = intCharHeight * 2
                        End If
                    Next

                    intYPos += intRowHeight
                Case GetType(ReceiptPrinterDrawingBitmapLine)
                    Dim rpbBitmap As ReceiptPrinterDrawingBitmapLine = CType(rpDraw, ReceiptPrinterDrawingBitmapLine)

                    DrawBitmap(gCanvas, rpbBitmap, intYPos)

                    intYPos += rpbBitmap.BitmapLines.Count
            End Select
        Next
    End Sub

    Private Shared Sub DrawCharacter(ByVal gCanvas As Graphics, ByVal cCharacter As Character, ByVal intXPos As Integer, ByVal intYPos As Integer, ByVal rfFont As ReceiptFont)
        rfFont.DrawCharacter(gCanvas, cCharacter.Character, intXPos, intYPos, cCharacter.Bold, cCharacter.Underline, cCharacter.Wide, cCharacter.High)
    End Sub

    ''' <summary>
    ''' Draws the row block at its natural size against the left edge; the temporary bitmap is
    ''' disposed once it has been copied onto the canvas.
    ''' </summary>
    Private Shared Sub DrawBitmap(ByVal gCanvas As Graphics, ByVal blLine As ReceiptPrinterDrawingBitmapLine, ByVal intYPos As Integer)
        Using bmpLine As Bitmap = blLine.ToBitmap()
            gCanvas.DrawImage(bmpLine, New Rectangle(0, intYPos, bmpLine.Width, bmpLine.Height))
        End Using
    End Sub
End Class
