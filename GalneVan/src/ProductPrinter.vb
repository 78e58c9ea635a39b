' Loads the active printers that have product categories from the database, picks out the sale
' lines whose products fall in those categories, and prints them as an order docket. LoadPrinters
' builds each ProductPrinter from two database passes. Print then chooses a path: a "local" device
' goes to the receipt hardware, a Windows printer gets a rendered bitmap, and a RawEscP printer
' gets control-sequence bytes written straight to the spooler. All three paths build their text
' through GetReceiptLines, which first calls FilterProducts against the shared product cache.
Imports Valtatia.Logging
Imports Valtatia.POS.ReceiptEntities
Imports GalneVan.modEnums
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices

Public Class ProductPrinter
    ''' <summary>
    ''' Document name given to raw spooler jobs, so it is what appears in the print queue for
    ''' dockets sent by SendJobToPrinter.
    ''' </summary>
    Private Const PRINT_JOB_NAME As String = "OrderDocket"

    Public ReadOnly Property Name As String

    ''' <summary>
    ''' Category IDs this printer accepts. FilterProducts matches each product's CategoryID against
    ''' this list, so a product in any listed category is printed here.
    ''' </summary>
    Public ReadOnly Property Categories As List(Of Integer)

    Public ReadOnly Property ReceiptName As String

    Public ReadOnly Property Device As String

    Public ReadOnly Property PrinterType As ProductPrinterTypeEnum

    ''' <summary>
    ''' Used as the line width for receipt processing and, multiplied by 12, as the pixel width for
    ''' bitmap and raw rendering.
    ''' </summary>
    Public ReadOnly Property WidthChars As Integer


    Public ReadOnly Property FontSize As Single
    Public ReadOnly Property CutDots As Integer

    ''' <summary>
    ''' The ANSI entry point marshals the device name as an ANSI string. A handle it returns must be
    ''' released with ClosePrinter.
    ''' </summary>
    Private Declare Ansi Function OpenPrinter Lib "winspool.drv" _
                                               Alias "OpenPrinterA" (
                                               ByVal pPrinterName As String,
                                               ByRef phPrinter As IntPtr,
                                               ByVal pDefault As IntPtr) As Boolean

    Private Declare Unicode Function ClosePrinter Lib "winspool.Drv" (
                                                 ByVal hPrinter As IntPtr) As Boolean

    ''' <summary>
    ''' Level-1 document info passed to StartDocPrinterA, with all three members marshalled as ANSI
    ''' string pointers.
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

    ''' <summary>
    ''' Set only for RawEscP printers and Nothing otherwise, so only the RawEscP branch of Print may
    ''' reach code that uses it.
    ''' </summary>
    Private ReadOnly m_pcsControl As PrinterControlSequences

    ''' <summary>
    ''' Makes two passes over one connection: first a map from printer ID to its category IDs, then
    ''' the active printers that appear in that map. For example, rows (P1,3), (P1,5) and (P2,3)
    ''' give P1 [3,5] and P2 [3], and an active P3 with no rows is left out.
    ''' </summary>
    Public Shared Function LoadPrinters() As List(Of ProductPrinter)

        Dim lstResult As New List(Of ProductPrinter)
        Dim dctPrinterIdCategorieList As New Dictionary(Of Guid, List(Of Integer))


        Using conConnection As New SqlConnection(g_strConnectionString)
            conConnection.Open()

            'Map Printers to Categories
            For Each pcCategory As DbPcsPosPrinterCategory In DbPcsPosPrinterCategory.LoadAll(conConnection, Nothing)
                ' Further rows for a printer already seen are appended to its list, so a repeated
                ' row gives a repeated ID; Contains in FilterProducts behaves the same either way.
                If dctPrinterIdCategorieList.ContainsKey(pcCategory.PosPrinterID) Then
                    dctPrinterIdCategorieList(pcCategory.PosPrinterID).Add(pcCategory.CategoryID)
                Else
                    dctPrinterIdCategorieList.Add(pcCategory.PosPrinterID, New List(Of Integer)({pcCategory.CategoryID}))
                End If
            Next

            For Each ppPrinter As DbPcsPosPrinter In DbPcsPosPrinter.LoadAllActive(conConnection, Nothing)
                'Do not add printers that have not been assigned to a category
                If dctPrinterIdCategorieList.ContainsKey(ppPrinter.PosPrinterID) Then
                    lstResult.Add(New ProductPrinter(ppPrinter, dctPrinterIdCategorieList(ppPrinter.PosPrinterID)))
                End If
            Next

            conConnection.Close()
        End Using

        Return lstResult

    End Function

    ''' <summary>
    ''' Private, so instances come only from LoadPrinters, which always passes a non-empty category
    ''' list.
    ''' </summary>
    Private Sub New(ByVal ppPrinter As DbPcsPosPrinter, ByVal lstCategories As List(Of Integer))
        Me.Name = ppPrinter.Name
        Me.Categories = lstCategories
        Me.ReceiptName = ppPrinter.ReceiptName
        Me.Device = ppPrinter.Device

        ' The integer is cast without a range check. A value outside the enum matches neither Case
        ' in Print, so a non-local device then prints nothing.
        Me.PrinterType = CType(ppPrinter.PrinterType, ProductPrinterTypeEnum)
        Me.WidthChars = ppPrinter.WidthChars
        Me.FontSize = CSng(ppPrinter.FontSize)
        Me.CutDots = ppPrinter.CutDots

        If Me.PrinterType = ProductPrinterTypeEnum.RawEscP Then
            Me.m_pcsControl = New PrinterControlSequencesEscP()
        End If

    End Sub

    Public Sub Print(ByVal lstSelectedLines As List(Of SaleLine), ByVal sSale As Sale, ByVal wwWindow As IWin32Window)
        ' A "local" device in any letter case takes this path whatever PrinterType says.
        If Device.Equals("local", StringComparison.OrdinalIgnoreCase) Then
            PrintLocal(lstSelectedLines, sSale, wwWindow)
        Else
            Select Case Me.PrinterType
                Case ProductPrinterTypeEnum.Windows
                    PrintWindows(lstSelectedLines, sSale)

                Case ProductPrinterTypeEnum.RawEscP
                    SendJobToPrinter(RenderEscP(lstSelectedLines, sSale))

            End Select
        End If
    End Sub

    Private Sub PrintLocal(ByVal lstSelectedLines As List(Of SaleLine), ByVal sSale As Sale, ByVal wwWindow As IWin32Window)
        PosHardware.ReceiptPrint1(GetReceiptLines(lstSelectedLines, sSale), Nothing, wwWindow)
    End Sub

    Private Sub PrintWindows(ByVal lstSelectedLines As List(Of SaleLine), ByVal sSale As Sale)

        ' Width in pixels is WidthChars times 12, so 42 characters give a 504-pixel bitmap. The
        ' Using disposes the bitmap after the print call returns.
        Using bPrint As Bitmap = ReceiptPrinter.RenderToBitmap(GetReceiptLines(lstSelectedLines, sSale), Me.WidthChars * 12, Me.WidthChars)

            Log.LogDebug("Printing kitchen docket: " & bPrint.Width & "x" & bPrint.Height)

            ' Prints the whole bitmap on a single page at the printer named by Device.
            With New PrintDocumentBitmap(bPrint)
                .PrinterSettings.PrinterName = Me.Device
                .Print()
            End With

            Log.LogDebug("Printing kitchen docket complete")

        End Using

    End Sub

    Private Function RenderEscP(ByVal lstSelectedLines As List(Of SaleLine), ByVal sSale As Sale) As Byte()
        Dim lstReceiptLines As List(Of String) = GetReceiptLines(lstSelectedLines, sSale)
        ' The lines are joined with CRLF into one tagged string so it can be split into text and
        ' formatting entities.
        Dim lstReceiptEntities As List(Of ReceiptEntity) = ReceiptPrinter.BreakDownTaggedString(String.Join(vbCrLf, lstReceiptLines))

        Using msData As New System.IO.MemoryStream()
            Dim psData As New PrinterStream(msData, Me.WidthChars * 12, Me.m_pcsControl)
            psData.Init()

            psData.PrintEntities(lstReceiptEntities)

            ' The loop runs zero times when the setting is 0 or less, so no extra feed is added
            ' before the cut.
            For i As Integer = 1 To Settings.ExtraLinesBeforeReceiptCut
                psData.WriteString(vbCrLf)
            Next

            ' The cut sequence comes last, after the entities and feed lines, so the paper is cut
            ' below the docket.
            psData.WriteBytes(Me.m_pcsControl.Cut(96))
            Return msData.ToArray()

        End Using
    End Function

    ''' <summary>
    ''' The nested Try/Finally blocks ensure EndDocPrinter runs once StartDocPrinter has succeeded
    ''' and ClosePrinter once OpenPrinter has succeeded, even if WriteBytes throws. Each failed call
    ''' is turned into an exception built from the last Win32 error.
    ''' </summary>
    Private Sub SendJobToPrinter(ByVal abytData As Byte())

        Dim hPrinter As IntPtr ' The printer handle.
        Dim di As New DOC_INFO ' Describes your document (name, port, data type).
        ' Initialize the printer handle.
        hPrinter = IntPtr.Zero
        ' Fill in the structure with info about this "document."
        di.pDocName = PRINT_JOB_NAME
        di.pOutputFile = Nothing
        di.pDataType = "RAW"
        ' Open the named printer.
        If OpenPrinter(Me.Device, hPrinter, IntPtr.Zero) Then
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
                            Marshal.ThrowExceptionForHR(Marshal.GetHRForLastWin32Error())    ' StartPagePrinter
                        End If
                    Finally
                        EndDocPrinter(hPrinter)
                    End Try
                Else
                    Marshal.ThrowExceptionForHR(Marshal.GetHRForLastWin32Error())    ' StartDocPrinter
                End If
            Finally
                ClosePrinter(hPrinter)
            End Try
        Else
            Marshal.ThrowExceptionForHR(Marshal.GetHRForLastWin32Error())    ' OpenPrinter
        End If

    End Sub

    ' Write your data as bytes.
    Private Sub WriteBytes(ByVal ipHPrinter As IntPtr, ByVal abytData As Byte())
        ' WritePrinter takes a pointer, so the managed array is copied into a CoTaskMem buffer.
        ' The buffer is freed before the result is checked, so the throw on a failed write happens
        ' after it is released.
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
        If Not blnWritten Then
            Marshal.ThrowExceptionForHR(Marshal.GetHRForLastWin32Error())    ' WritePrinter
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing, not an empty list, when none of the selected lines belong to this printer's
    ''' categories. The one connection opened here serves both KitchenReceiptData and
    ''' ReceiptProcessor.Process.
    ''' </summary>
    Private Function GetReceiptLines(ByVal lstSelectedLines As List(Of SaleLine), ByVal sSale As Sale) As List(Of String)
        Dim lstReceiptLines As List(Of String) = Nothing
        Using conConnection As New SqlConnection(g_strConnectionString)
            conConnection.Open()

            Dim lstSelectedProducts As List(Of SaleLine) = Me.FilterProducts(lstSelectedLines, sSale)

            If Not lstSelectedProducts.Count = 0 Then

                lstReceiptLines = ReceiptProcessor.Process(New KitchenReceiptData(conConnection, g_intOperatorCode, g_strOperatorUserName, sSale, lstSelectedProducts, Me.ReceiptName),
                                             conConnection, Me.ReceiptName, Me.WidthChars, Config.WeightDecimalPlaces, False)
            End If

            conConnection.Close()
        End Using
        Return lstReceiptLines
    End Function

    ''' <summary>
    ''' Keeps the input order and returns an empty list when the cache is Nothing. With categories
    ''' [3,5]: line A (category 3) is kept, B (category 7) is dropped, C (product without a
    ''' category) is dropped, and D (code not in the cache) is dropped, giving [A].
    ''' </summary>
    Private Function FilterProducts(ByVal lstSelectedLines As List(Of SaleLine), ByVal sSale As Sale) As List(Of SaleLine)

        Dim productResult As Product
        Dim lstResult As New List(Of SaleLine)

        If Not Cache.ProductsByCode Is Nothing Then
            For Each selectedLine As SaleLine In lstSelectedLines
                If Cache.ProductsByCode.ContainsKey(selectedLine.ProductCode) Then
                    productResult = Cache.ProductsByCode.Item(selectedLine.ProductCode)

                    If productResult.CategoryID.HasValue AndAlso Me.Categories.Contains(productResult.CategoryID.Value) Then
                        lstResult.Add(selectedLine)
                    End If

                End If
            Next

        End If
        Return lstResult

    End Function

    ''' <summary>
    ''' A PrintDocument that draws one held bitmap as a single page.
    ''' </summary>
    Private Class PrintDocumentBitmap
        Inherits System.Drawing.Printing.PrintDocument

        Public Property Bitmap As Bitmap

        Public Sub New(ByVal bBitmap As Bitmap)
            Me.Bitmap = bBitmap
        End Sub

        ''' <summary>
        ''' The base call comes first so any PrintPage handlers still run. The image is drawn at the
        ''' top-left corner, and HasMorePages is False so the job ends after this page.
        ''' </summary>
        Protected Overrides Sub OnPrintPage(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
            MyBase.OnPrintPage(e)
            e.Graphics.DrawImage(Me.Bitmap, New Point(0, 0))
            e.HasMorePages = False
        End Sub

    End Class
End Class
