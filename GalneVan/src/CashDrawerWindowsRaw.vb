' Opens a cash drawer by sending the printer's drawer-kick control sequence as a raw job through
' the Windows print spooler. The constructor stores the printer name, pin and pulse times and
' creates an ESC/P sequence generator. Pop opens the printer, starts a document and a page, hands
' the sequence to WriteBytes, then always ends the page and document and closes the printer. Open
' and Close do nothing, so each Pop is a self-contained print job. Spooler failures surface as
' Win32Exception carrying the last Win32 error code.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices
Public Class CashDrawerWindowsRaw
    Inherits CashDrawer

    Private Const PRINT_JOB_NAME As String = "Cash Drawer"

    Private m_strPrinterName As String
    Private m_intPinIndex As Integer
    Private m_intOnTime As Integer
    Private m_intOffTime As Integer
    Private m_pcsControl As PrinterControlSequences

    ''' <summary>
    ''' Strings are marshalled as ANSI pointers to match the "A" entry points used for OpenPrinter
    ''' and StartDocPrinter; StartDocPrinter is called with level 1, which expects exactly these
    ''' three fields.
    ''' </summary>
    Private Structure DOC_INFO
        <MarshalAs(UnmanagedType.LPStr)> Dim pDocName As String
        <MarshalAs(UnmanagedType.LPStr)> Dim pOutputFile As String
        <MarshalAs(UnmanagedType.LPStr)> Dim pDataType As String
    End Structure

    <DllImport("winspool.drv", EntryPoint:="OpenPrinterA", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)> Private Shared Function _
    OpenPrinter(<MarshalAs(UnmanagedType.LPStr)> pPrinterName As String, ByRef phPrinter As IntPtr, pDefault As IntPtr) As Boolean
    End Function

    <DllImport("winspool.Drv", CharSet:=CharSet.Unicode, ExactSpelling:=True, SetLastError:=True)> Private Shared Function _
    ClosePrinter(hPrinter As IntPtr) As Boolean
    End Function

    <DllImport("winspool.Drv", EntryPoint:="StartDocPrinterA", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)> Private Shared Function _
    StartDocPrinter(hPrinter As IntPtr, level As Integer, <[In]> ByRef pDI As DOC_INFO) As Boolean
    End Function

    <DllImport("winspool.Drv", ExactSpelling:=True, SetLastError:=True)> Private Shared Function EndDocPrinter(hPrinter As IntPtr) As Boolean
    End Function

    <DllImport("winspool.Drv", ExactSpelling:=True, SetLastError:=True)> Private Shared Function _
    StartPagePrinter(hPrinter As IntPtr) As Boolean
    End Function

    <DllImport("winspool.Drv", ExactSpelling:=True, SetLastError:=True)> Private Shared Function _
    EndPagePrinter(hPrinter As IntPtr) As Boolean
    End Function

    <DllImport("winspool.Drv", ExactSpelling:=True, SetLastError:=True)> Private Shared Function _
    WritePrinter(hPrinter As IntPtr, pBytes As IntPtr, dwCount As Int32, ByRef dwWritten As Integer) As Boolean
    End Function

    Public Sub New(strPrinterName As String, intPinIndex As Integer, intOnTime As Integer, intOffTime As Integer)
        m_strPrinterName = strPrinterName
        m_intPinIndex = intPinIndex
        m_intOnTime = intOnTime
        m_intOffTime = intOffTime
        m_pcsControl = New PrinterControlSequencesEscP
    End Sub

    Public Overrides Sub Open()
    End Sub

    Public Overrides Sub Close()
    End Sub

    Public Overrides Function Pop() As Boolean
        ' The "RAW" data type makes the spooler pass the bytes to the printer unchanged instead of
        ' rendering them, which the control sequence needs; a Nothing output file sends the job to
        ' the printer itself.
        Dim di As New DOC_INFO With {.pDocName = PRINT_JOB_NAME, .pOutputFile = Nothing, .pDataType = "RAW"}
        Dim hPrinter As IntPtr
        ' The nested checks undo only what has already been opened: a StartPagePrinter failure
        ' ends the document and closes, and a StartDocPrinter failure only closes. The error code
        ' is read before those cleanup calls so they cannot overwrite it.
        If OpenPrinter(m_strPrinterName, hPrinter, IntPtr.Zero) Then
            If StartDocPrinter(hPrinter, 1, di) Then
                If Not StartPagePrinter(hPrinter) Then
                    Dim intErrorCode As Integer = Marshal.GetLastWin32Error
                    EndDocPrinter(hPrinter)
                    ClosePrinter(hPrinter)
                    Throw New System.ComponentModel.Win32Exception(intErrorCode)
                End If
            Else
                Dim intErrorCode As Integer = Marshal.GetLastWin32Error
                ClosePrinter(hPrinter)
                Throw New System.ComponentModel.Win32Exception(intErrorCode)
            End If
        Else
            Throw New System.ComponentModel.Win32Exception(Marshal.GetLastWin32Error)
        End If
        Try
            ' Both times are halved, giving a Double that CByte rounds to even, so 50 becomes 25
            ' and 25 becomes 12. A pin or halved time above 255 throws OverflowException, but
            ' because it is inside the Try the page, document and printer are still closed.
            WriteBytes(hPrinter, m_pcsControl.KickDrawer(CByte(m_intPinIndex), CByte(m_intOnTime / 2), CByte(m_intOffTime / 2)))
        Finally
            EndPagePrinter(hPrinter)
            EndDocPrinter(hPrinter)
            ClosePrinter(hPrinter)
        End Try
        ' Success is the only way to reach this line, since every failure above throws instead of
        ' returning False.
        Return True
    End Function

    ''' <summary>
    ''' ASCII encoding turns any non-ASCII character into '?' before the bytes go to WriteBytes.
    ''' </summary>
    Private Sub WriteString(ipHPrinter As IntPtr, strData As String)
        WriteBytes(ipHPrinter, Text.Encoding.ASCII.GetBytes(strData))
    End Sub

    ''' <summary>
    ''' WritePrinter takes a raw pointer, so the managed bytes are copied into CoTaskMem first. The
    ''' buffer is freed before the result is checked, so it is released whether the write succeeded
    ''' or not.
    ''' </summary>
    Private Sub WriteBytes(ipHPrinter As IntPtr, abytData As Byte())
        Dim ipBytes As IntPtr = Marshal.AllocCoTaskMem(abytData.Length)
        If ipBytes = IntPtr.Zero Then Marshal.ThrowExceptionForHR(Marshal.GetLastWin32Error)
        Marshal.Copy(abytData, 0, ipBytes, abytData.Length)
        Dim intWritten As Integer
        Dim blnReturn As Boolean = WritePrinter(ipHPrinter, ipBytes, abytData.Length, intWritten)
        Marshal.FreeCoTaskMem(ipBytes)
        If Not blnReturn Then Throw New System.ComponentModel.Win32Exception(Marshal.GetLastWin32Error)
    End Sub
End Class
