' Prints label templates as bitmaps on a printer reached over a serial port. The public methods
' turn a file name or a label name into a path under a "Labels" folder beside the executing
' assembly, then call PrintInternal. PrintInternal saves the table data and opens the serial port
' named by strPrinter. It sends paper type and bit order once, then lets ExLabelPrinting render
' the label against the data table. Each time the export callback hands back image bytes, one page
' is sized, sent and printed. The nested RM5800Printer only writes raw command bytes to the port
' stream and never reads a reply.
Imports Valtatia
Imports Valtatia.ExLabel.SDK
Imports System.IO
Imports System.IO.Ports
Imports System.Reflection

Public Class LabelPrinterExLabelSDKRM5800
    Inherits LabelPrinter

    ''' <summary>
    ''' Canvas width for every bitmap and the width given to paged mode; an image wider than this is
    ''' drawn at a negative X, so its leftmost columns fall off the canvas.
    ''' </summary>
    Private Const PRINTER_HEAD_WIDTH_PIXELS As Integer = 864

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Sub PrintLabelFile(ByVal strFile As String, ByVal dtTable As DataTable, Optional ByVal strPrinter As String = Nothing, Optional intQuantity As Integer = -1)
        PrintInternal(GetLabelByPath(strFile), dtTable, strPrinter, intQuantity)
    End Sub

    Public Overrides Sub PrintLabelName(ByVal strName As String, ByVal dtTable As DataTable, Optional ByVal strPrinter As String = Nothing, Optional intQuantity As Integer = -1)
        PrintInternal(GetLabelByName(strName), dtTable, strPrinter, intQuantity)
    End Sub

    ''' <summary>
    ''' The name is used as given, extension included, e.g. "a.btw" gives &lt;assembly
    ''' folder&gt;\Labels\a.btw.
    ''' </summary>
    Private Function GetLabelByPath(ByVal strLabelFile As String) As String
        Dim strAssemblyDirectory As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly.Location)
        Dim strLabelsFolder As String = Path.Combine(strAssemblyDirectory, "Labels")
        Return Path.Combine(strLabelsFolder, strLabelFile)
    End Function

    ''' <summary>
    ''' Always appends ".btw", e.g. "Pallet" gives &lt;assembly folder&gt;\Labels\Pallet.btw.
    ''' </summary>
    Private Function GetLabelByName(ByVal strLabelName As String) As String
        Dim strAssemblyDirectory As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly.Location)
        Dim strLabelsFolder As String = Path.Combine(strAssemblyDirectory, "Labels")
        Return Path.Combine(strLabelsFolder, strLabelName & ".btw")
    End Function

    Private Sub PrintInternal(ByVal strFileName As String, ByVal dtTable As DataTable, ByVal strPrinter As String, ByVal intQuantity As Integer)
        ' Runs before the port is opened, so the data is already saved if Open or rendering
        ' throws.
        SaveLastPrintedLabelData(dtTable)
        Dim elpObject = New ExLabelPrinting() With {
                            .ExLabelFilePath = strFileName,
                            .PrinterName = strPrinter}
        ' Zero or the default -1 leaves NumberOfCopies at whatever ExLabelPrinting sets by
        ' default.
        If intQuantity > 0 Then
            elpObject.NumberOfCopies = intQuantity
        End If

        ' strPrinter serves both as the printer name and as the serial port name. A write blocked
        ' longer than 5000 ms throws a TimeoutException.
        Using Printer = New Ports.SerialPort(strPrinter)
            Printer.WriteTimeout = 5000

            Printer.Open()

            Dim rm5800 As New RM5800Printer(Printer.BaseStream)
            ' Sent once per job, before any page, so every rendered page shares this setup.
            rm5800.SetPaperType(&H2)
            rm5800.SetImageEndiannessMSBLeft()

            elpObject.ExportLabelToBitMap(Sub(abytBytes As Byte(), intCopies As Integer)
                                              Using msImage As New MemoryStream(abytBytes)
                                                  Using bImage As Bitmap = Image.FromStream(msImage)
                                                      ' Print the label
                                                      rm5800.SetPagedMode(PRINTER_HEAD_WIDTH_PIXELS, CUShort(bImage.Height))
                                                      rm5800.PrintBitmap(bImage, True)
                                                      ' The page is only printed after all of its bitmap
                                                      ' bytes have been written.
                                                      rm5800.PagedModePrint()
                                                  End Using
                                              End Using
                                          End Sub, dtTable, "", False)

            Printer.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Thin command writer over the open port's stream, with one method per printer command.
    ''' </summary>
    Private Class RM5800Printer
        Private m_sPrinterStream As Stream

        Public Sub New(sPrinterStream As Stream)
            m_sPrinterStream = sPrinterStream
        End Sub

        Public Sub SetPaperType(bytPaperType As Byte)
            Write(&H12S, &H2FS, bytPaperType)
        End Sub

        Public Sub SetPagedMode(shtWidth As UShort, shtHeight As UShort)
            Write(&H12S, AscW("z"c), &H0S)
            ' GetBytes writes the UShort in machine byte order, which is low byte first on
            ' x86/x64, e.g. 864 (&H360) is sent as &H60, &H03.
            Write(BitConverter.GetBytes(shtWidth))
            Write(BitConverter.GetBytes(shtHeight))
        End Sub

        Public Sub SetImageEndiannessMSBLeft() ' This also must be set lower in the info code for the barcode label to work properly (otherwise incorrect part of the image contains information, i.e. white space or the barcode being inverted).
            Write(&H1BS, AscW("="c), &H1S)
        End Sub

        Public Sub SetImageEndiannessLSBLeft() ' This also must be set upper in the info code for the receipt images to work properly (the image is rotated)
            Write(&H1BS, AscW("="c), &H0S)
        End Sub

        Public Sub PrintBitmap(bBitmap As Bitmap, blnBitOrderMSBFirst As Boolean)
            Dim iBitmap As ImageManipulator = Nothing

            ' White canvas at head width and source height; drawing at X = 864 - width
            ' right-aligns the image, so a 600-pixel-wide label starts at X = 264.
            Using bExpanded As New Bitmap(PRINTER_HEAD_WIDTH_PIXELS, bBitmap.Height, Imaging.PixelFormat.Format24bppRgb)
                Using g As Graphics = Graphics.FromImage(bExpanded)
                    g.Clear(Color.White)
                    g.DrawImageUnscaledAndClipped(bBitmap, New Rectangle(PRINTER_HEAD_WIDTH_PIXELS - bBitmap.Width, 0, bBitmap.Width, bBitmap.Height))
                    g.Flush()
                End Using

                iBitmap = ImageManipulator.FromBitmap(bExpanded)
            End Using

            ' The canvas keeps the source height, so the height sent after ESC V matches the rows
            ' that ToPrinterBytes packs.
            iBitmap.DitherPixels()
            Write(&H1BS, AscW("V"c))
            Write(BitConverter.GetBytes(CUShort(iBitmap.Height)))
            Write(iBitmap.ToPrinterBytes(blnBitOrderMSBFirst))
        End Sub

        Public Sub PagedModePrint()
            Write(&H12S, AscW("z"c), &H1S, &H0S)
        End Sub

        ''' <summary>
        ''' ParamArray lets callers pass single bytes or one array, and each call becomes one
        ''' Stream.Write of the whole buffer.
        ''' </summary>
        Private Sub Write(ParamArray abytBuffer As Byte())
            m_sPrinterStream.Write(abytBuffer, 0, abytBuffer.Length)
        End Sub
    End Class

End Class
