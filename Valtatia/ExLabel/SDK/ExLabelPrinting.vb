' Stand-in for the label designer's printing SDK: label design files (.btw) are the designer's own
' format, which is not read here. Each label is drawn plainly instead: the label's name, then the
' data row's fields, one "column: value" a line, 72 mm wide.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.IO

Namespace ExLabel.SDK
    ''' <summary>Prints a label file once per data row, or hands each label back as a PNG image.</summary>
    Public Class ExLabelPrinting
        Private Const LABEL_WIDTH_MM As Single = 72.0F
        Private Const DEFAULT_DPI As Integer = 203
        Private Const DEFAULT_PRINTER As String = "(default)"

        Public Property ExLabelFilePath As String
        ''' <summary>The Windows printer; Nothing, empty or "(default)" (as the till's label settings name it) for the default one.</summary>
        Public Property PrinterName As String
        Public Property NumberOfCopies As Integer = 1

        ''' <summary>
        ''' Prints a label for each row that strRowFilter selects (all rows when empty), drawn at the
        ''' printer's resolution when blnUsePrinterResolution, else at 203 dpi.
        ''' </summary>
        Public Sub PrintLabel(dtData As DataTable, strRowFilter As String, blnUsePrinterResolution As Boolean)
            Dim lstLabels As New List(Of Bitmap)
            Dim pdDocument As PrintDocument = NewPrintDocument()
            Try
                pdDocument.PrinterSettings.Copies = CShort(Math.Max(1, NumberOfCopies))
                Dim intDpi As Integer = If(blnUsePrinterResolution, Math.Max(pdDocument.DefaultPageSettings.PrinterResolution.X, DEFAULT_DPI), DEFAULT_DPI)
                lstLabels.AddRange(SelectRows(dtData, strRowFilter).Select(Function(drRow) DrawLabel(drRow, intDpi)))
                Dim intNext As Integer = 0
                AddHandler pdDocument.PrintPage, Sub(sender As Object, e As PrintPageEventArgs)
                                                     Dim bmpLabel As Bitmap = lstLabels(intNext)
                                                     ' Page units are hundredths of an inch.
                                                     e.Graphics.DrawImage(bmpLabel, New RectangleF(e.MarginBounds.Left, e.MarginBounds.Top, bmpLabel.Width * 100.0F / intDpi, bmpLabel.Height * 100.0F / intDpi))
                                                     intNext += 1
                                                     e.HasMorePages = intNext < lstLabels.Count
                                                 End Sub
                If lstLabels.Count > 0 Then pdDocument.Print()
            Finally
                pdDocument.Dispose()
                lstLabels.ForEach(Sub(bmp) bmp.Dispose())
            End Try
        End Sub

        ''' <summary>Hands each label (as PNG bytes) and the number of copies to aLabel, in row order.</summary>
        Public Sub ExportLabelToBitMap(aLabel As Action(Of Byte(), Integer), dtData As DataTable, strRowFilter As String, blnUsePrinterResolution As Boolean)
            Dim intDpi As Integer = DEFAULT_DPI
            If blnUsePrinterResolution Then
                Using pdDocument As PrintDocument = NewPrintDocument()
                    intDpi = Math.Max(pdDocument.DefaultPageSettings.PrinterResolution.X, DEFAULT_DPI)
                End Using
            End If
            For Each drRow As DataRow In SelectRows(dtData, strRowFilter)
                Using bmpLabel As Bitmap = DrawLabel(drRow, intDpi)
                    Using msImage As New MemoryStream()
                        bmpLabel.Save(msImage, ImageFormat.Png)
                        aLabel(msImage.ToArray(), Math.Max(1, NumberOfCopies))
                    End Using
                End Using
            Next
        End Sub

        ''' <summary>A print document on PrinterName, or on the default printer.</summary>
        Private Function NewPrintDocument() As PrintDocument
            Dim pdDocument As New PrintDocument()
            If Not String.IsNullOrEmpty(PrinterName) AndAlso PrinterName <> DEFAULT_PRINTER Then pdDocument.PrinterSettings.PrinterName = PrinterName
            Return pdDocument
        End Function

        Private Shared Function SelectRows(dtData As DataTable, strRowFilter As String) As DataRow()
            If dtData Is Nothing Then Return {}
            Return If(String.IsNullOrEmpty(strRowFilter), dtData.Select(), dtData.Select(strRowFilter))
        End Function

        Private Function DrawLabel(drRow As DataRow, intDpi As Integer) As Bitmap
            Dim lstLines As New List(Of String) From {Path.GetFileNameWithoutExtension(If(ExLabelFilePath, ""))}
            For Each dcColumn As DataColumn In drRow.Table.Columns
                lstLines.Add(dcColumn.ColumnName & ": " & Convert.ToString(drRow(dcColumn)))
            Next
            Dim intWidth As Integer = CInt(LABEL_WIDTH_MM / 25.4F * intDpi)
            Using fntText As New Font(FontFamily.GenericSansSerif, intDpi / 8.0F, FontStyle.Regular, GraphicsUnit.Pixel)
                Dim intLineHeight As Integer = CInt(Math.Ceiling(fntText.GetHeight(intDpi)))
                Dim bmpLabel As New Bitmap(intWidth, intLineHeight * lstLines.Count + intLineHeight \ 2, PixelFormat.Format24bppRgb)
                bmpLabel.SetResolution(intDpi, intDpi)
                Using gLabel As Graphics = Graphics.FromImage(bmpLabel)
                    gLabel.Clear(Color.White)
                    For i As Integer = 0 To lstLines.Count - 1
                        gLabel.DrawString(lstLines(i), fntText, Brushes.Black, New RectangleF(0, i * intLineHeight, intWidth, intLineHeight))
                    Next
                End Using
                Return bmpLabel
            End Using
        End Function
    End Class
End Namespace
