Imports System.Drawing
Imports System.Windows.Forms
Imports Valtatia.POS.ReceiptEntities
Imports Valtatia.POS.ReceiptRendering

''' <summary>
''' Renders lists of receipt entities through ReceiptRenderer and checks the resulting bitmap by its
''' size, by where dark pixels fall and, for the barcode, by decoding it with ZXing. All positions
''' in the assertions are dots on the 12x24 font grid, so a text row is 24 dots tall and a normal
''' character is 12 dots wide. Each band is stacked below the last, which is how the expected
''' coordinates are worked out.
''' </summary>
Public Class ReceiptRenderingTests
    ''' <summary>
    ''' A pixel counts as black when its brightness is under one half. The scan covers Left to
    ''' Right-1 and Top to Bottom-1 and stops at the first dark pixel.
    ''' </summary>
    Private Shared Function HasBlack(bmp As Bitmap, rect As Rectangle) As Boolean
        For y As Integer = rect.Top To rect.Bottom - 1
            For x As Integer = rect.Left To rect.Right - 1
                If bmp.GetPixel(x, y).GetBrightness() < 0.5F Then Return True
            Next
        Next
        Return False
    End Function

    <Fact>
    Public Sub ReceiptEntitiesRenderToABitmap()
        Using bmpLogo As New Bitmap(40, 20)
            Using g As Graphics = Graphics.FromImage(bmpLogo)
                ' The whole logo is black, so any part of it that is drawn shows up to HasBlack.
                g.Clear(Color.Black)
            End Using
            Dim lstEntities As New List(Of ReceiptEntity) From {
                New ReceiptEntityBold(), New ReceiptEntityText("TOTAL"), New ReceiptEntityNormal(), New ReceiptEntityText(vbCrLf & "Thank you" & vbCrLf),
                New ReceiptEntityNVLogo(1),
                New ReceiptEntityBarcode("0109312345678907" & "3103001250"),
                New ReceiptEntityBitmap(bmpLogo, HorizontalAlignment.Right)}

            Using bmpReceipt As Bitmap = ReceiptRenderer.Render(lstEntities, ReceiptFont.Font12x24, 384)
                ' Two text rows of 24 dots, the barcode's 60, the bitmap's 20; the stored logo takes none.
                Assert.Equal(384, bmpReceipt.Width)
                Assert.Equal(24 * 2 + 60 + 20, bmpReceipt.Height)
                ' "TOTAL" is five 12-dot cells, from 0 to 60 on the first row; the rest of that
                ' row, from 60 to 384, must stay white.
                Assert.True(HasBlack(bmpReceipt, New Rectangle(0, 0, 60, 24)))
                Assert.False(HasBlack(bmpReceipt, New Rectangle(60, 0, 324, 24)))
                ' The 40-dot bitmap is right-aligned, so it starts at 384 - 40 = 344, below the
                ' two text rows and the barcode at 48 + 60 = 108.
                Assert.True(HasBlack(bmpReceipt, New Rectangle(344, 108, 40, 20)))
                Assert.False(HasBlack(bmpReceipt, New Rectangle(0, 108, 344, 20)))

                Dim zxReader As New ZXing.BarcodeReader()
                zxReader.Options.PossibleFormats = New List(Of ZXing.BarcodeFormat) From {ZXing.BarcodeFormat.CODE_128}
                ' Only the barcode band, rows 48 to 108, is cut out, so the reader sees no text or
                ' logo.
                Using bmpBarcode As Bitmap = bmpReceipt.Clone(New Rectangle(0, 48, 384, 60), bmpReceipt.PixelFormat)
                    Dim zxResult = zxReader.Decode(bmpBarcode)
                    Assert.NotNull(zxResult)
                    Assert.Equal("0109312345678907" & "3103001250", zxResult.Text)
                    ' ZXing reports ]C1 when a Code 128 symbol starts with FNC1, so this checks
                    ' that the renderer emits a GS1-128 symbol rather than plain Code 128.
                    Assert.Equal("]C1", zxResult.ResultMetadata(ZXing.ResultMetadataType.SYMBOLOGY_IDENTIFIER))
                End Using
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub TextWrapsAtThePaperEdgeAndWideTextTakesTwoCells()
        Dim lstEntities As New List(Of ReceiptEntity) From {New ReceiptEntityText(New String("x"c, 12)), New ReceiptEntityWide(), New ReceiptEntityText("WW")}
        ' 120 dots hold ten 12-dot cells: the last two x go to a second row, then two double-wide W fill 48 more.
        Using bmpReceipt As Bitmap = ReceiptRenderer.Render(lstEntities, ReceiptFont.Font12x24, 120)
            ' 48 dots is two rows: the two wrapped x and both wide W share the second row.
            Assert.Equal(48, bmpReceipt.Height)
            ' After the two x at 0 to 24, the W take 24 to 48 and 48 to 72; this box catches the
            ' second W.
            Assert.True(HasBlack(bmpReceipt, New Rectangle(48, 24, 48, 24)))
            ' Nothing is drawn from 96 to the paper edge, so no third cell appeared.
            Assert.False(HasBlack(bmpReceipt, New Rectangle(72 + 24, 24, 24, 24)))
        End Using
    End Sub
End Class
