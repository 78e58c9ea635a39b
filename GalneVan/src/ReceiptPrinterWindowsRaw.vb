Imports Valtatia.POS.ReceiptEntities
Imports System.Runtime.InteropServices

''' <summary>
''' Builds each receipt as one block of printer commands and hands it to the Windows spooler as a
''' single RAW job. Each job opens and closes its own printer handle.
''' </summary>
Public Class ReceiptPrinterWindowsRaw
    Inherits ReceiptPrinter

    Private Const PRINT_JOB_NAME As String = "Receipt"

    Private Declare Ansi Function OpenPrinter Lib "winspool.drv" _
                                          Alias "OpenPrinterA" (
                                          ByVal pPrinterName As String,
                                          ByRef phPrinter As IntPtr,
                                          ByVal pDefault As IntPtr) As Boolean

    Private Declare Unicode Function ClosePrinter Lib "winspool.Drv" (
                                            ByVal hPrinter As IntPtr) As Boolean

    ''' <summary>
    ''' Field order and ANSI strings must match what StartDocPrinterA reads for level 1, which is
    ''' the level SendJobToPrinter passes.
    ''' </summary>
    Private Structure DOC_INFO
        <MarshalAs(UnmanagedType.LPStr)> Dim pDocName As String
        <MarshalAs(UnmanagedType.LPStr)> Dim pOutputFile As String
        <MarshalAs(UnmanagedType.LPStr)> Dim pDataType As String
    End Structure

    Private Declare Ansi Function StartDocPrinter Lib "winspool.Drv" Alias "StartDocPrinterA" (ByVal hPrinter As IntPtr, ByVal level As Int32, <[In]()> ByRef pDI As DOC_INFO) As Boolean
    Private Declare Function EndDocPrinter Lib "winspool.Drv" (ByVal hPrinter As IntPtr) As Boolean
    Private Declare Function StartPagePrinter Lib "winspool.Drv" (ByVal hPrinter As IntPtr) As Boolean
    Private Declare Function EndPagePrinter Lib "winspool.Drv" (ByVal hPrinter As IntPtr) As Boolean
    Private Declare Function WritePrinter Lib "winspool.Drv" (ByVal hPrinter As IntPtr, ByVal pBytes As IntPtr, ByVal dwCount As Int32, ByRef dwWritten As Int32) As Boolean

    Private m_strPrinterName As String
    Private m_intCutFeedDots As Integer
    Private m_blnPrintAsImage As Boolean
    Private m_pcsControl As PrinterControlSequences
    Private m_rfFont As Valtatia.POS.ReceiptRendering.ReceiptFont

    Public Sub New(ByVal strPrinterName As String,
                   ByVal intWidthChars As Integer,
                   ByVal intCutFeedDots As Integer,
                   ByVal blnPrintAsImage As Boolean,
                   ByVal pleLanguage As PrinterLanguageEnum)

        m_strPrinterName = strPrinterName
        m_intWidthChars = intWidthChars
        m_intCutFeedDots = intCutFeedDots
        m_blnPrintAsImage = blnPrintAsImage
        m_pcsControl = GetControlSequences(pleLanguage)

        ' GetWidthPixels reads m_strPrinterName, so the name must be assigned before this call.
        ' The width is then fixed for the life of the object.
        m_intWidthPixels = GetWidthPixels()
        If m_blnPrintAsImage Then

            ' The font is only needed when printing as an image, so in text mode m_rfFont stays
            ' Nothing.
            m_rfFont = GetBestReceiptFont(m_intWidthPixels, m_intWidthChars)

        End If

    End Sub

    ''' <summary>
    ''' Each print job opens and closes the printer itself, so there is no handle to hold between
    ''' jobs.
    ''' </summary>
    Public Overrides Sub Open()

        'Nothing to do

    End Sub

    Public Overrides Sub Close()

        'Nothing to do

    End Sub

    ''' <summary>
    ''' The whole job is built in memory and sent once, so a failure while rendering sends nothing
    ''' to the printer. In image mode the voucher and feed lines are appended to the caller's list.
    ''' </summary>
    Protected Overrides Sub Print(ByVal lstReceiptEntities As List(Of ReceiptEntity),
                                  ByVal lavVoucher As LoyaltyAppVoucher,
                                  ByVal wwWindow As IWin32Window)

        Dim abytData As Byte()

        ' Image mode renders receipt, voucher and feed into one bitmap. Text mode sends the
        ' entities as printer commands and adds the voucher as a separate bitmap.
        If m_blnPrintAsImage Then
            Using msData As New System.IO.MemoryStream()

                'Get Printer Data
                Dim psData As New PrinterStream(msData, Me.WidthPixels, m_pcsControl)
                psData.Init()

                'Render voucher image taking as much width as allowed by the printer
                If Not lavVoucher Is Nothing AndAlso
                    Me.WidthPixels > 0 Then

                    ' The width is not positive when the DPI could not be read (GetPrinterDPI
                    ' gives -1), and the voucher is skipped then.
                    Dim bVoucher As Bitmap = lavVoucher.RenderReceptBitmap(Me.WidthPixels)
                    lstReceiptEntities.Add(New ReceiptEntityText(vbCrLf))
                    lstReceiptEntities.Add(New ReceiptEntityBitmap(Nothing, bVoucher, bVoucher.Height, bVoucher.Width, HorizontalAlignment.Center))

                End If


                'Feed vertical
                For i As Integer = 0 To Settings.ExtraLinesBeforeReceiptCut - 1
                    ' Feed lines are added as entities so they become blank space at the bottom of
                    ' the bitmap, ahead of the cut.
                    lstReceiptEntities.Add(New ReceiptEntityText(vbCrLf))
                Next i

                ' The bitmap is disposed once its command bytes have been written.
                Using bReceipt As Bitmap = Valtatia.POS.ReceiptRendering.ReceiptRenderer.Render(lstReceiptEntities, m_rfFont, m_intWidthPixels)
                    psData.WriteBytes(m_pcsControl.Bitmap(bReceipt, m_intWidthPixels))
                End Using

                psData.WriteBytes(m_pcsControl.Cut(m_intCutFeedDots))

                'Return out the printer data
                abytData = msData.ToArray()
            End Using

        Else

            Using msData As New System.IO.MemoryStream()

                'Get Printer Data
                Dim psData As New PrinterStream(msData, Me.WidthPixels, m_pcsControl)
                psData.Init()

                psData.PrintEntities(lstReceiptEntities)

                'Render voucher image taking as much width as allowed by the printer
                If Not lavVoucher Is Nothing AndAlso
                    Me.WidthPixels > 0 Then

                    ' Two line breaks separate the voucher from the receipt text.
                    psData.WriteString(vbCrLf + vbCrLf)
                    Using bVoucher As Bitmap = lavVoucher.RenderReceptBitmap(Me.WidthPixels)
                        psData.WriteBytes(m_pcsControl.Bitmap(bVoucher, m_intWidthPixels))
                    End Using
                End If

                ' A zero or negative setting skips the write.
                If Settings.ExtraLinesBeforeReceiptCut > 0 Then
                    psData.WriteString(RepeatString(vbCrLf, Settings.ExtraLinesBeforeReceiptCut))
                End If

                psData.WriteBytes(m_pcsControl.Cut(m_intCutFeedDots))

                'Return out the printer data
                abytData = msData.ToArray()
            End Using

        End If

        SendJobToPrinter(abytData)

    End Sub

    ''' <summary>
    ''' The whole job is skipped when the width is not positive. Only the bitmap and a cut are
    ''' written, with no Init sequence.
    ''' </summary>
    Public Overrides Sub PrintBitmap(ByVal bBitmap As Bitmap, ByVal wwWindow As IWin32Window)

        If Me.WidthPixels > 0 Then
            Dim abytData As Byte()


            'Get Printer Data
            Using msData As New System.IO.MemoryStream()
                Dim psData As New PrinterStream(msData, Me.WidthPixels, m_pcsControl)


                psData.WriteBytes(m_pcsControl.Bitmap(bBitmap, m_intWidthPixels))


                psData.WriteBytes(m_pcsControl.Cut(m_intCutFeedDots))

                abytData = msData.ToArray()
            End Using


            'Send data to print
            SendJobToPrinter(abytData)
        End If


    End Sub

    ''' <summary>
    ''' The printable width in hundredths of an inch times the DPI gives dots. For example, 283 /
    ''' 100 * 203 = 574.49, which CInt makes 574 and the check below snaps to 576. A DPI of -1 gives
    ''' a negative width.
    ''' </summary>
    Private Function GetWidthPixels() As Integer
        Dim intWidthPixels As Integer
        Using docPrint As New System.Drawing.Printing.PrintDocument()

            'You have to do it this way as PrinterSettings.DefaultPageSettings
            'doesn't have a way of getting the printable area
            docPrint.PrinterSettings.PrinterName = m_strPrinterName
            intWidthPixels = CInt(docPrint.DefaultPageSettings.PrintableArea.Width / 100 * GetPrinterDPI(m_strPrinterName))
        End Using

        'Many Receipt printers will report things closer to their real specs, handle these special cases now
        If intWidthPixels >= 574 AndAlso intWidthPixels <= 578 Then
            ' Readings within two dots of 576 or 864 are snapped to that exact value.
            intWidthPixels = 576
        ElseIf intWidthPixels >= 862 AndAlso intWidthPixels <= 866 Then
            intWidthPixels = 864
        End If
        Return intWidthPixels
    End Function

    ''' <summary>
    ''' The order is Open, StartDoc, StartPage, write, EndPage, EndDoc, Close. The Finally blocks
    ''' still run EndDocPrinter and ClosePrinter when the write throws.
    ''' </summary>
    Private Sub SendJobToPrinter(ByVal abytData As Byte())

        Dim hPrinter As IntPtr ' The printer handle.
        Dim di As New DOC_INFO ' Describes your document (name, port, data type).
        ' Initialize the printer handle.
        hPrinter = IntPtr.Zero
        ' Fill in the structure with info about this "document."
        di.pDocName = PRINT_JOB_NAME
        ' Nothing as the output file sends the job to the printer's port rather than to a file.
        di.pOutputFile = Nothing
        di.pDataType = "RAW"
        ' Open the named printer.
        If OpenPrinter(m_strPrinterName, hPrinter, IntPtr.Zero) Then
            Try
                ' Tell the spooler that you want to send some RAW data to the printer after this point
                ' RAW bypasses the printer driver, and is actually giving you direct access to the
                ' printer.
                If StartDocPrinter(hPrinter, 1, di) Then
                    Try
                        If StartPagePrinter(hPrinter) Then
                            ' Send your data here.
                            WriteBytes(hPrinter, abytData)
                            ' We're done writing data, so gracefully close everything up.
                            EndPagePrinter(hPrinter)
                        Else
                            Throw New System.ComponentModel.Win32Exception(Marshal.GetLastWin32Error())    ' StartPagePrinter
                        End If
                    Finally
                        EndDocPrinter(hPrinter)
                    End Try
                Else
                    Throw New System.ComponentModel.Win32Exception(Marshal.GetLastWin32Error())    ' StartDocPrinter
                End If
            Finally
                ClosePrinter(hPrinter)
            End Try
        Else
            Throw New System.ComponentModel.Win32Exception(Marshal.GetLastWin32Error())    ' OpenPrinter
        End If

    End Sub



    ' Write your data as bytes.
    Private Sub WriteBytes(ByVal ipHPrinter As IntPtr, ByVal abytData As Byte())
        Dim ipUnmanagedBytes As IntPtr
        Dim dwWritten As Int32
        ' Allocate some unmanaged memory for those bytes.
        ipUnmanagedBytes = Marshal.AllocCoTaskMem(abytData.Length)
        If ipUnmanagedBytes = IntPtr.Zero Then
            Marshal.ThrowExceptionForHR(Marshal.GetLastWin32Error())    ' Couldn't allocate the memory
        End If
        ' Copy the managed byte array into the unmanaged array.
        Marshal.Copy(abytData, 0, ipUnmanagedBytes, abytData.Length)
        ' Send the unmanaged bytes to the printer.
        Dim blnWritten As Boolean = WritePrinter(ipHPrinter, ipUnmanagedBytes, abytData.Length, dwWritten)
        ' Free the unmanaged memory that you allocated earlier.
        Marshal.FreeCoTaskMem(ipUnmanagedBytes)
        ' The result is checked only after the buffer is freed, so a failed write does not keep
        ' the memory.
        If Not blnWritten Then
            Throw New System.ComponentModel.Win32Exception(Marshal.GetLastWin32Error())    ' WritePrinter
        ElseIf dwWritten <> abytData.Length Then
            Throw New IO.IOException("Only " & dwWritten & " of " & abytData.Length & " bytes were written to the printer.")
        End If
    End Sub

    ''' <summary>
    ''' Gets the horizontal DPI of the printer.
    ''' </summary>
    ''' <param name="strPrinterName">The name of the printer</param>
    ''' <returns>-1 if the DPI could not be determined, otherwise the highest possible DPI the printer supports</returns>
    Private Function GetPrinterDPI(ByVal strPrinterName As String) As Integer

        Dim psStettings As New System.Drawing.Printing.PrinterSettings() With {
                                                                           .PrinterName = strPrinterName
                                                                           }

        ' PrinterResolutions is non-generic, so it is cast before sorting. The highest X wins and
        ' Y breaks ties. An empty collection gives -1.
        Dim prPrintRes As System.Drawing.Printing.PrinterResolution =
                psStettings.PrinterResolutions _
                .Cast(Of Object) _
                .Select(Function(prRes) DirectCast(prRes, System.Drawing.Printing.PrinterResolution)) _
                .OrderByDescending(Function(prRes) prRes.X) _
                .ThenByDescending(Function(prRes) prRes.Y) _
                .Select(Function(prRes) prRes) _
                .FirstOrDefault()

        If Not prPrintRes Is Nothing Then
            Return prPrintRes.X
        Else
            Return -1
        End If

    End Function

End Class
