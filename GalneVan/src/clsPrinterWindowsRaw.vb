' Builds each receipt or bitmap job as a raw printer byte stream in memory and sends it to a named
' Windows printer through the winspool API as one RAW spooler document. The constructor picks the
' control sequences for the printer language and computes the printable width in pixels once, from
' the printer's printable area and its highest listed resolution. Print writes the receipt
' entities, an optional voucher bitmap, any extra feed lines and a cut, then hands the bytes to
' SendJobToPrinter. SendJobToPrinter opens and closes its own printer handle for every job, with
' WriteBytes doing the unmanaged copy and write.
Imports System.IO
Imports System.Runtime.InteropServices

Public Class clsPrinterWindowsRaw
    Inherits clsPrinter

    ''' <summary>
    ''' Document name shown in the Windows print queue for every job this class submits, receipts
    ''' and bitmaps alike.
    ''' </summary>
    Private Const PRINT_JOB_NAME As String = "Receipt"

    Private m_strPrinterName As String
    ''' <summary>
    ''' Paper feed before cutting, passed to Cut through CByte, so a value outside 0 to 255 raises
    ''' an OverflowException when printing rather than here.
    ''' </summary>
    Private m_intCutFeedDots As Integer
    Private m_pcsControl As PrinterControlSequences

    ''' <summary>
    ''' Matches the Win32 DOC_INFO_1 layout passed at level 1 to StartDocPrinterA; the ANSI string
    ''' marshalling fits that A entry point.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> Private Structure DOC_INFO
        <MarshalAs(UnmanagedType.LPStr)> Public pDocName As String
        <MarshalAs(UnmanagedType.LPStr)> Public pOutputFile As String
        <MarshalAs(UnmanagedType.LPStr)> Public pDataType As String
    End Structure

    <DllImport("winspool.Drv", EntryPoint:="ClosePrinter", SetLastError:=True, CharSet:=CharSet.Unicode, ExactSpelling:=True, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ClosePrinter(ByVal hPrinter As IntPtr) As Boolean
    End Function

    <DllImport("winspool.Drv", EntryPoint:="EndDocPrinter", SetLastError:=True, ExactSpelling:=True, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function EndDocPrinter(ByVal hPrinter As IntPtr) As Boolean
    End Function

    <DllImport("winspool.Drv", EntryPoint:="EndPagePrinter", SetLastError:=True, ExactSpelling:=True, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function EndPagePrinter(ByVal hPrinter As IntPtr) As Boolean
    End Function

    <DllImport("winspool.drv", EntryPoint:="OpenPrinterA", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function OpenPrinter(<MarshalAs(UnmanagedType.LPStr)> ByVal pPrinterName As String, ByRef phPrinter As IntPtr, ByVal pDefault As IntPtr) As Boolean
    End Function

    <DllImport("winspool.Drv", EntryPoint:="StartDocPrinterA", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function StartDocPrinter(ByVal hPrinter As IntPtr, ByVal level As Integer, <[In]> ByRef pDI As DOC_INFO) As Boolean
    End Function

    <DllImport("winspool.Drv", EntryPoint:="StartPagePrinter", SetLastError:=True, ExactSpelling:=True, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function StartPagePrinter(ByVal hPrinter As IntPtr) As Boolean
    End Function

    <DllImport("winspool.Drv", EntryPoint:="WritePrinter", SetLastError:=True, ExactSpelling:=True, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function WritePrinter(ByVal hPrinter As IntPtr, ByVal pBytes As IntPtr, ByVal dwCount As Integer, ByRef dwWritten As Integer) As Boolean
    End Function

    ''' <summary>
    ''' The pixel width is computed once here, so the named printer must already be known to
    ''' Windows. GetPrinterDPI returns -1 when no resolution is listed, which makes the width
    ''' negative, and Print and PrintBitmap only emit bitmaps when WidthPixels is above zero.
    ''' </summary>
    Public Sub New(ByVal strPrinterName As String, ByVal intWidthChars As Integer, ByVal intCutFeedDots As Integer, ByVal pleLanguage As PrinterLanguageEnum)
        m_intCutFeedDots = intCutFeedDots
        m_strPrinterName = strPrinterName
        m_pcsControl = clsPrinter.GetControlSequences(pleLanguage)
        m_intWidthChars = intWidthChars
        m_intWidthPixels = GetWidthPixels()
    End Sub

    ''' <summary>
    ''' Nothing to do here, because SendJobToPrinter acquires and releases a printer handle for each
    ''' job.
    ''' </summary>
    Public Overrides Sub Open()
    End Sub

    Public Overrides Sub Close()
    End Sub

    Protected Overrides Sub Print(ByVal lstReceiptEntities As List(Of ReceiptEntity), lavVoucher As LoyaltyAppVoucher)
        ' The whole job is assembled in memory first, so it reaches the spooler as a single
        ' document in one WritePrinter call.
        Using objStream = New MemoryStream()
            Dim psStream As PrinterStream = New PrinterStream(objStream, WidthPixels, m_pcsControl)
            psStream.Init()
            psStream.PrintEntities(lstReceiptEntities)
            ' The voucher is rendered to the pixel width, so it is skipped when no positive width
            ' is known; the two blank lines separate it from the receipt text.
            If lavVoucher IsNot Nothing AndAlso WidthPixels > 0 Then
                psStream.WriteString(vbCrLf + vbCrLf)
                Using bmpVoucher = lavVoucher.RenderReceptBitmap(WidthPixels)
                    psStream.WriteBytes(m_pcsControl.Bitmap(bmpVoucher))
                End Using
            End If
            If (Settings.ExtraLinesBeforeReceiptCut > 0) Then
                psStream.WriteString(clsPrinter.RepeatString(vbCrLf, Settings.ExtraLinesBeforeReceiptCut))
            End If
            ' The cut always comes last, after any extra feed lines, so it falls below all printed
            ' content.
            psStream.WriteBytes(m_pcsControl.Cut(CByte(m_intCutFeedDots)))
            SendJobToPrinter(objStream.ToArray)
        End Using
    End Sub

    Public Overrides Sub PrintBitmap(ByVal bBitmap As System.Drawing.Bitmap)
        ' Without a positive pixel width nothing is sent at all, not even the cut.
        If WidthPixels > 0 Then
            Using objStream As New MemoryStream
                Dim psStream As New PrinterStream(objStream, WidthPixels, m_pcsControl)
                psStream.WriteBytes(m_pcsControl.Bitmap(bBitmap))
                psStream.WriteBytes(m_pcsControl.Cut(CByte(m_intCutFeedDots)))
                SendJobToPrinter(objStream.ToArray)
            End Using
        End If
    End Sub

    Private Function GetWidthPixels() As Integer
        Using prPrintDoc As New System.Drawing.Printing.PrintDocument()
            prPrintDoc.PrinterSettings.PrinterName = m_strPrinterName
            ' PrintableArea is in hundredths of an inch, so a width of 283 at 203 dpi gives 283 /
            ' 100 * 203 = 574.49, which CInt rounds to 574 pixels.
            Return CInt(prPrintDoc.DefaultPageSettings.PrintableArea.Width / 100.0F * GetPrinterDPI(m_strPrinterName))
        End Using
    End Function

    ''' <summary>
    ''' The RAW data type makes the spooler pass the bytes to the printer unchanged, so the control
    ''' sequences reach the device as written.
    ''' </summary>
    Private Sub SendJobToPrinter(ByVal abytData() As Byte)
        Dim diDocInfo As New DOC_INFO()
        diDocInfo.pDocName = PRINT_JOB_NAME
        diDocInfo.pOutputFile = Nothing
        diDocInfo.pDataType = "RAW"

        Dim ipHPrinter As IntPtr
        ' The nested Try/Finally blocks unwind in reverse order. EndDocPrinter runs whenever
        ' StartDocPrinter succeeded and ClosePrinter whenever OpenPrinter succeeded, even if
        ' writing throws. Each failed call is turned into an exception built from its last Win32
        ' error.
        If OpenPrinter(m_strPrinterName, ipHPrinter, IntPtr.Zero) Then
            Try
                If StartDocPrinter(ipHPrinter, 1, diDocInfo) Then
                    Try
                        If StartPagePrinter(ipHPrinter) Then
                            WriteBytes(ipHPrinter, abytData)
                            ' EndPagePrinter is skipped if WriteBytes throws, but the Finally
                            ' below still ends the document.
                            EndPagePrinter(ipHPrinter)
                        Else
                            Marshal.ThrowExceptionForHR(Marshal.GetHRForLastWin32Error)
                        End If
                    Finally
                        EndDocPrinter(ipHPrinter)
                    End Try
                Else
                    Marshal.ThrowExceptionForHR(Marshal.GetHRForLastWin32Error)
                End If
            Finally
                ClosePrinter(ipHPrinter)
            End Try
        Else
            Marshal.ThrowExceptionForHR(Marshal.GetHRForLastWin32Error)
        End If
    End Sub

    Private Sub WriteBytes(ByVal ipHPrinter As IntPtr, ByVal abytData() As Byte)
        ' WritePrinter takes an unmanaged pointer, so the bytes are copied into COM task memory.
        ' That memory is freed right after the call, before any failure is reported.
        Dim ipUnmanagedData As IntPtr = Marshal.AllocCoTaskMem(abytData.Length)
        If ipUnmanagedData = IntPtr.Zero Then
            Marshal.ThrowExceptionForHR(Marshal.GetLastWin32Error)
        End If
        Marshal.Copy(abytData, 0, ipUnmanagedData, abytData.Length)
        Dim intWritten As Integer
        Dim blnResult As Boolean = WritePrinter(ipHPrinter, ipUnmanagedData, abytData.Length, intWritten)
        Marshal.FreeCoTaskMem(ipUnmanagedData)
        If Not blnResult Then
            Marshal.ThrowExceptionForHR(Marshal.GetHRForLastWin32Error)
        ElseIf intWritten <> abytData.Length Then
            Throw New IOException("Only " & intWritten & " of " & abytData.Length & " bytes were written to the printer.")
        End If
    End Sub

    Private Function GetPrinterDPI(ByVal strPrinterName As String) As Integer
        Dim prSettings As New System.Drawing.Printing.PrinterSettings
        prSettings.PrinterName = strPrinterName
        ' PrinterResolutions is enumerated as Object and cast, then sorted so the first entry has
        ' the largest X, with ties broken by Y. Only its X is returned, so the horizontal
        ' resolution alone drives the pixel width.
        Dim prResults = (From prRes In prSettings.PrinterResolutions.Cast(Of Object)
                         Let prResOfCorrectType = CType(prRes, System.Drawing.Printing.PrinterResolution)
                         Order By prResOfCorrectType.X Descending, prResOfCorrectType.Y Descending
                         Select prResOfCorrectType).FirstOrDefault
        If prResults IsNot Nothing Then
            Return prResults.X
        Else
            Return -1
        End If
    End Function

End Class
